<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LoaderTests
    ' Closes the open Form1 from a timer on the test's own thread, so that ShowDialog returns.
    Private Shared Function RunMain(args As String()) As CarpetMasterLoader.Form1
        Dim shown As CarpetMasterLoader.Form1 = Nothing
        Dim closer As New Timer With {.Interval = 300}
        AddHandler closer.Tick, Sub()
                                    ' Stopping first keeps a later tick from looking again once
                                    ' the form is gone; Single throws unless exactly one Form1 is
                                    ' open.
                                    closer.Stop()
                                    shown = Application.OpenForms.OfType(Of CarpetMasterLoader.Form1)().Single()
                                    shown.Close()
                                End Sub
        closer.Start()
        CarpetMasterLoader.Module1.main(args)
        Return shown
    End Function

    <Fact>
    Public Sub MainKeepsFirstArgumentAndShowsTheDialog()
        Assert.Equal("Send File", RunMain({"pattern.bmp", "second"}).Text)
        ' Only the first argument is kept, so "second" is dropped.
        Assert.Equal("pattern.bmp", CarpetMasterLoader.Module1.cmdline)

        Assert.NotNull(RunMain({}))
        ' An empty argument list leaves cmdline as "", not the value from the earlier call.
        Assert.Equal("", CarpetMasterLoader.Module1.cmdline)
    End Sub
End Class
