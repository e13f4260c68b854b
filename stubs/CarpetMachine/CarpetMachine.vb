' Stand-in for the carpet machine, which this project can't have: it serves one serial port
' with the frames that Form1.SendPack writes and writes the files they carry under a folder.
' Usage: mono CarpetMachine.exe PORT FOLDER
Imports System.IO
Imports System.IO.Ports
Imports System.Text

Module CarpetMachine
    Dim Port As SerialPort

    ' Inside a frame every "S" is sent twice; the second one is dropped here.
    Private Function ReadByte() As Byte
        Dim b As Byte = Port.ReadByte()
        If b = Asc("S") Then Port.ReadByte()
        Return b
    End Function

    ' The path under Folder that a frame's data names, with its folders made.
    Private Function PathUnder(Folder As String, data As Byte()) As String
        Dim Name As String = Path.Combine(Folder, Encoding.ASCII.GetString(data))
        Directory.CreateDirectory(Path.GetDirectoryName(Name))
        Return Name
    End Function

    Sub Main(ByVal sArgs() As String)
        Dim Folder As String = sArgs(1)
        Dim FileName As String = Nothing
        Dim Stream As FileStream = Nothing
        Port = New SerialPort(sArgs(0))
        Port.Open()
        Do
            If Port.ReadByte() <> Asc("S") Then Continue Do
            Dim size As Integer = ReadByte()
            Dim command As Char = Chr(ReadByte())
            Dim data(size - 1) As Byte
            Dim CheckSUM As Byte = 5 Xor size Xor Asc(command)
            For I = 0 To size - 1
                data(I) = ReadByte()
                CheckSUM = CheckSUM Xor data(I)
            Next
            If ReadByte() <> CheckSUM Then
                Port.Write("B")
                Continue Do
            End If

            Select Case command
                Case "F"
                    FileName = PathUnder(Folder, data)
                    Stream = File.Create(FileName)
                Case "W"
                    If size > 0 Then
                        Stream.Write(data, 0, size)
                    Else
                        Stream.Close()
                    End If
                Case "C"
                    Dim Name As String = PathUnder(Folder, data)
                    File.Delete(Name)
                    File.Move(FileName, Name)
            End Select
            Port.Write("G")
        Loop
    End Sub
End Module
