' Starts the program by keeping the first command-line argument, or an empty string, in cmdline
' and showing Form1 modally, and asks the FTD2XX driver for the COM port number of FTDI device 0.
' UartPack builds one serial frame: call init first, then any mix of AddByte, AddInt and AddLong,
' then Send. Send writes a 0x01 marker, a one-byte count and then the buffered payload.
Imports System.IO.Ports
Module Module1
    Public cmdline As String
    Public Declare Function FT_Open Lib "FTD2XX.DLL" (ByVal intDeviceNumber As Integer, ByRef lngHandle As Integer) As Integer
    Public Declare Function FT_Close Lib "FTD2XX.DLL" (ByVal lngHandle As Integer) As Integer
    Public Declare Function FT_GetComPortNumber Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByRef lplComPortNumber As Long) As Integer
 
    <STAThread()>
    Public Sub main(ByVal sArgs() As String)
        ' charger et exécuter le formulaire de démarrage du projet.
        If sArgs.Length > 0 Then
            cmdline = sArgs(0)
            Form1.ShowDialog()
        Else
            cmdline = ""
            Form1.ShowDialog()
        End If
    End Sub
    Function GetFTPortNumber() As Integer
        Dim ftStatus As Long
        Dim ComNumber As Long
        Dim ftHandle As Integer ' FTD2XX handle
        Dim intDeviceNumber As Integer ' Device Number

        intDeviceNumber = 0
            ' Return the handle for the first instance of a device.
            ftStatus = FT_Open(intDeviceNumber, ftHandle)
        ' A nonzero status means the open failed, so -1 is returned and no handle is closed.
        If (ftStatus <> 0) Then Return -1
        ' A valid handle is returned.
        FT_GetComPortNumber(ftHandle, ComNumber)
        FT_Close(ftHandle)
        Return ComNumber
    End Function

End Module
Class UartPack
    ''' <summary>
    ''' Holds the payload after escaping; charcount is its fill length, while SentNumber counts
    ''' unescaped bytes plus the 1 set by init.
    ''' </summary>
    Public SentS(256) As Byte
    Public charcount As Integer
    Public SentString As String
    Public SentNumber As Integer
    Sub AddByte(ByVal b As Byte)
        SentNumber = SentNumber + 1
        ' A data byte of 0x01 is stored doubled, so 0x01 takes two buffer slots but adds only one
        ' to SentNumber.
        If b = &H1 Then
            SentS(charcount) = &H1
            SentS(charcount + 1) = &H1
            charcount = charcount + 2
        Else
            SentS(charcount) = b
            charcount = charcount + 1
        End If
    End Sub
    Sub AddLong(ByVal l As Integer)
        ' Both branches emit big-endian bytes; for example -2 gives FF FF FF FE, and 0x01020304
        ' gives 01 02 03 04 before escaping.
        If l < 0 Then
            AddByte(CByte((l >> 24) And &HFF))
            AddByte(CByte((l >> 16) And &HFF))
            AddByte(CByte((l >> 8) And &HFF))
            AddByte(CByte(l And &HFF))

        Else
            AddByte(CByte((l \ 2 ^ 24))) : l = l Mod 2 ^ 24
            AddByte(CByte((l \ 2 ^ 16))) : l = l Mod 2 ^ 16
            AddByte(CByte((l \ 2 ^ 8))) : l = l Mod 2 ^ 8
            AddByte(CByte((l And &HFF)))

        End If
    End Sub
    Sub AddInt(ByVal l As Int16)
        If l < 0 Then
            AddByte(CByte((l >> 8) And &HFF))
            AddByte(CByte(l And &HFF))
        Else
            AddByte(CByte((l \ 2 ^ 8))) : l = l Mod 2 ^ 8
            AddByte(CByte((l And &HFF)))

        End If

    End Sub

    Sub init()
        charcount = 0
        SentNumber = 1
        SentString = ""
    End Sub
    Sub Send(ByRef MSComm1 As SerialPort)
        ' A SentNumber below 2 means no byte was added since init.
        If SentNumber < 2 Then MsgBox("nothing to send !") : Exit Sub
        If MSComm1.IsOpen = False Then MsgBox("error on port") : Exit Sub

        MSComm1.Write(Chr(&H1))
        ' The count byte is SentNumber, the unescaped payload length plus one.
        MSComm1.Write(New Byte() {SentNumber}, 0, 1)
        MSComm1.Write(SentS, 0, charcount)
    End Sub

End Class
