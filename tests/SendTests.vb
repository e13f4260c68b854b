Imports System.IO
Imports System.IO.Ports
Imports System.Threading

' Run under stubs/with-carpet-machine: CarpetMachine answers on /dev/ttyUSB0 and writes under
' CARPET_FOLDER.
Public Class SendTests
    Private Shared ReadOnly Received As String = Environment.GetEnvironmentVariable("CARPET_FOLDER")

    ' Clicks Send for a file of 250 bytes, "S" (83) among them, with only the ports given listed,
    ' never the machine's own; a message box that it shows is closed at once.
    Private Shared Function Click(ports As String(), name As String) As SendCM.Form1
        Dim pattern As String = Path.GetTempFileName()
        File.WriteAllBytes(pattern, Enumerable.Range(0, 250).Select(Function(i) CByte(i)).ToArray())
        Dim form As New SendCM.Form1()
        form.Show()
        form.cboComPort.Items.Clear()
        form.cboComPort.Items.AddRange(ports)
        form.PathNameTB.Text = pattern
        form.LatinNameTB.Text = name
        Dim closer As New Windows.Forms.Timer With {.Interval = 300}
        AddHandler closer.Tick, Sub() Application.OpenForms.OfType(Of Form)().Except({form}).ToList().ForEach(Sub(box) box.Close())
        closer.Start()
        form.Button1.PerformClick()
        closer.Dispose()
        Return form
    End Function

    ' Sends through the ports given to CarpetMachine; the file lands under its Latin name.
    Private Shared Function Send(ports As String(), name As String) As SendCM.Form1
        Assert.NotNull(Received)
        Dim form = Click(ports, name)
        Assert.Equal(File.ReadAllBytes(form.PathNameTB.Text), File.ReadAllBytes(Path.Combine(Received, "image", name & ".bmp")))
        Assert.False(File.Exists(Path.Combine(Received, "image", "temp.bmp")))
        Return form
    End Function

    <Fact>
    Public Sub SendWritesTheFileUnderItsLatinName()
        Using form = Send({"/dev/ttyUSB0"}, "Rose")
            Assert.Equal("250 Bytes Sent successfully.", form.Text)
            Assert.Empty(form.ErrorListBox.Items)
        End Using
    End Sub

    <Fact>
    Public Sub PortThatCannotOpenIsWarnedAndSkipped()
        Using form = Send({"/dev/ttyNONE", "/dev/ttyUSB0"}, "Tulip")
            Assert.Equal("/dev/ttyNONE Error", form.ErrorListBox.Items(0))
        End Using
    End Sub

    ' Runs test with a socat pty pair of its own: a port at each end of a cable.
    Private Shared Sub WithCable(test As Action(Of String, SerialPort))
        Dim ends As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim cable = Process.Start("socat", $"pty,raw,echo=0,link={ends}A pty,raw,echo=0,link={ends}B")
        Try
            While Not (File.Exists(ends & "A") AndAlso File.Exists(ends & "B"))
                Thread.Sleep(100)
            End While
            ' The cable is pulled after 30 s, so that a Send that never gives up still ends.
            Using other As New SerialPort(ends & "B") With {.ReadTimeout = 2000},
                  unplug As New Threading.Timer(Sub(state) cable.Kill(), Nothing, 30000, Timeout.Infinite)
                other.Open()
                test(ends & "A", other)
            End Using
        Finally
            If Not cable.HasExited Then cable.Kill()
        End Try
    End Sub

    ' Clicks Send on a port where the machine's answers are just the replies given, written ahead.
    Private Shared Function ClickWithReplies(replies As String) As SendCM.Form1
        Dim form As SendCM.Form1 = Nothing
        WithCable(Sub(port, machine)
            machine.Write(replies)
            form = Click({port}, "Lily")
        End Sub)
        Return form
    End Function

    <Fact>
    Public Sub SendStopsWithAMessageWhenTheMachineRejectsOrStopsAnswering()
        ' "F" rejected: no data is sent.
        Using form = ClickWithReplies("GB")
            Assert.Equal("Send File", form.Text)
            Assert.Empty(form.ErrorListBox.Items)
        End Using
        ' No answer after "F": each "W" is tried 10 times, then the transfer ends.
        Using form = ClickWithReplies("GG")
            Assert.Equal(10, form.ErrorListBox.Items.Count)
            Assert.Equal("Send File", form.Text)
        End Using
        ' "C" rejected after the 4 "W" packets were accepted: no success in the title.
        Using form = ClickWithReplies("GGGGGGB")
            Assert.Equal("Send File", form.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UartPackSendWritesStartCountAndEscapedBytes()
        WithCable(Sub(name, other)
            Using port As New SerialPort(name)
                port.Open()
                Dim pack As New CarpetMasterLoader.UartPack()
                pack.init()
                pack.AddByte(1)
                pack.AddInt(-2)
                pack.AddInt(300)
                pack.AddLong(-258)
                pack.AddLong(258)
                pack.Send(port)
                Dim expected As Byte() = {1, 14, 1, 1, &HFF, &HFE, 1, 1, 44, &HFF, &HFF, &HFE, &HFE, 0, 0, 1, 1, 2}
                Dim got(expected.Length - 1) As Byte
                For I = 0 To got.Length - 1
                    got(I) = other.ReadByte()
                Next
                Assert.Equal(expected, got)

                ' A count over 127 still goes out as its own byte.
                pack.init()
                For I = 1 To 130
                    pack.AddByte(7)
                Next
                pack.Send(port)
                Assert.Equal(1, other.ReadByte())
                Assert.Equal(131, other.ReadByte())
            End Using
        End Sub)
    End Sub
End Class
