' Sends a file to a device over a serial port using a small packet protocol. Button1_Click finds
' the port by sending a test packet on each listed port. It then sends an open command with a
' temporary name, the file in write packets, and a rename command with the final name. SendPack
' frames each packet through SendByte and waits for a one-byte acknowledgement. SerialPort1 is the
' shared state and must be open before any SendPack call.
Imports System.IO
Imports System.IO.Ports
Imports System.Text

Public Class Form1
    
    ''' <summary>
    ''' Holds the last acknowledgement character read by SendPack.
    ''' </summary>
    Dim FBack As String

    ''' <summary>
    ''' Preselects the first serial port found and takes the file path from the first command-line
    ''' argument, if one is given.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim PortNames As String() = SerialPort.GetPortNames()
            If PortNames.Length > 0 Then
                cboComPort.Items.AddRange(PortNames)
                cboComPort.Text = PortNames(0)
            End If
            If My.Application.CommandLineArgs.Count > 0 Then
                PathNameTB.Text = My.Application.CommandLineArgs(0)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim FileStream As FileStream = Nothing
        Try
            Dim I As Integer
            ' Probes ports in list order; the first port that acknowledges a T packet stays open
            ' and ends the loop.
            For I = 0 To cboComPort.Items.Count - 1

                cboComPort.Text = cboComPort.Items.Item(I)
                SerialPort1.PortName = cboComPort.Text
                SerialPort1.BaudRate = cboBaudRate.Text
                Try
                    SerialPort1.Open()
                    If SendPack("T", Nothing, 0) = "Sent" Then
                        Exit For
                    End If
                    SerialPort1.Close()
                Catch ex As Exception
                    SerialPort1.Close()
                    ErrorListBox.Items.Insert(0, cboComPort.Text & " Error")
                End Try

            Next

            If I > cboComPort.Items.Count - 1 Then
                MsgBox(".پورت مناسب پیدا نشد. لطفااتصال کابل به دستگاه و روشن بودن دستگاه را برسی کنید")
                Exit Sub
            End If

            Dim BytePack(255) As Byte


            Dim TempFileName As String = "image/temp.bmp"

            Dim FinalFileName As String = "image/" & LatinNameTB.Text & ".bmp"
            If SendPack("F", Encoding.ASCII.GetBytes(TempFileName), TempFileName.Length) <> "Sent" Then
                Throw New IOException("open err: " & TempFileName)
            End If

            FileStream = File.Open(PathNameTB.Text, FileMode.Open)

            ProgressBar1.Minimum = 0
            ' The extra 1 keeps the final byte count below Maximum, so SetProgressValue still sets
            ' it.
            ProgressBar1.Maximum = FileStream.Length + 1


            Dim Size As Integer
            Dim FinSize As Integer = 0
            Dim Feedback As String
            ' Reads up to 100 bytes per packet; the last read returns 0, so a zero-length W packet
            ' is sent before the loop ends.
            Do
                Size = FileStream.Read(BytePack, 0, 100)
                ' A packet that is still not accepted after 10 tries ends the transfer.
                Dim Tries As Integer = 0

                Do
                    Feedback = SendPack("W", BytePack, Size)
                    If Feedback <> "Sent" Then
                        ErrorListBox.Items.Insert(0, "write err: " & Feedback)
                        Tries = Tries + 1
                        If Tries = 10 Then Throw New IOException("write err: " & Feedback)
                    End If
                Loop While Feedback <> "Sent"

                FinSize = FinSize + Size
                SetProgressValue(FinSize)

            Loop While Size > 0

            If SendPack("C", Encoding.ASCII.GetBytes(FinalFileName), FinalFileName.Length) <> "Sent" Then
                Throw New IOException("rename err: " & FinalFileName)
            End If

            Me.Text = FinSize & " Bytes Sent successfully."

            FileStream.Close()


            SerialPort1.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            If FileStream IsNot Nothing Then FileStream.Close()
            SerialPort1.Close()
        End Try



    End Sub

    ''' <summary>
    ''' Frames a packet as S, size, command, data and checksum; the checksum XORs 5 with the size,
    ''' the command and each data byte. For T with no data this gives 5 Xor 0 Xor 84 = 81. Returns
    ''' Sent for a G reply, Bad Feedback for any other byte, and Too long if ReadByte throws.
    ''' </summary>
    Private Function SendPack(command As String, data As Byte(), size As Integer) As String

        Dim reply As String = "Sent"

        Dim CheckSUM As Byte = 5


        SerialPort1.Write("S")

        SendByte(size)
        CheckSUM = CheckSUM Xor size

        SendByte(Asc(command))
        CheckSUM = CheckSUM Xor Asc(command)

        For I = 0 To size - 1
            SendByte(data(I))
            CheckSUM = CheckSUM Xor data(I)
        Next

        SendByte(CheckSUM)

        Try
            FBack = Chr(SerialPort1.ReadByte)
            If FBack <> "G" Then
                reply = "Bad Feedback"
            End If

        Catch ex As Exception
            reply = "Too long"
        End Try

        Return reply
    End Function

    ''' <summary>
    ''' Sends one byte, doubling any S so the receiver can tell a data byte from the packet start
    ''' marker.
    ''' </summary>
    Private Sub SendByte(b As Byte)
        Dim bytes(1) As Byte

        If b = Asc("S") Then
            SerialPort1.Write("S")
        End If
        bytes(0) = b
        SerialPort1.Write(bytes, 0, 1)

    End Sub
    ''' <summary>
    ''' Draws the byte count straight onto the bar, so the text is lost when the control repaints.
    ''' </summary>
    Private Sub SetProgressValue(v As Integer)
        If v < ProgressBar1.Maximum Then

            ProgressBar1.Value = v
        End If
        Dim G As Graphics = ProgressBar1.CreateGraphics
        Dim s As String = Str(v) & "B"
        Dim f As New Font("Arial", 8.25!, FontStyle.Regular)
        G.DrawString(s, f, Brushes.Black, New PointF(ProgressBar1.Width / 2 - 10, ProgressBar1.Height / 2 - 7))
        f.Dispose()
        G.Dispose()
    End Sub



End Class
