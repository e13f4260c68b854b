Imports System.IO
Imports System.IO.Ports
Imports System.Threading

' Run under stubs/with-carpet-machine: CarpetMachine answers on /dev/ttyUSB0 and writes under
' CARPET_FOLDER.
Public Class SendTests
    Private Shared ReadOnly Received As String = Environment.GetEnvironmentVariable("CARPET_FOLDER")

    ' Sends a file of 250 bytes, "S" (83) among them, through the ports given; only these ports are
    ' listed, never the machine's own.
    Private Shared Function Send(ports As String(), name As String) As SendCM.Form1
        Assert.NotNull(Received)
        Dim pattern As String = Path.GetTempFileName()
        File.WriteAllBytes(pattern, Enumerable.Range(0, 250).Select(Function(i) CByte(i)).ToArray())
        Dim form As New SendCM.Form1()
        form.Show()
        form.cboComPort.Items.Clear()
        form.cboComPort.Items.AddRange(ports)
        form.PathNameTB.Text = pattern
        form.LatinNameTB.Text = name
        form.Button1.PerformClick()
        Assert.Equal(File.ReadAllBytes(pattern), File.ReadAllBytes(Path.Combine(Received, "image", name & ".bmp")))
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

    <Fact>
    Public Sub UartPackSendWritesStartCountAndEscapedBytes()
        Dim ends As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim cable = Process.Start("socat", $"pty,raw,echo=0,link={ends}A pty,raw,echo=0,link={ends}B")
        Try
            While Not (File.Exists(ends & "A") AndAlso File.Exists(ends & "B"))
                Thread.Sleep(100)
            End While
            Using port As New SerialPort(ends & "A"), other As New SerialPort(ends & "B") With {.ReadTimeout = 2000}
                port.Open()
                other.Open()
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
            End Using
        Finally
            cable.Kill()
        End Try
    End Sub
End Class
