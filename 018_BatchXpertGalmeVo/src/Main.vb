''' <summary>
''' The batch module of the SCADA runtime: keeps the batch users and their rights in BC_USERS in step with the
''' users of the SCADA project whose folder is on the command line (default: the current folder), until the
''' process is ended (Ctrl+C or its end by the runtime).
''' </summary>
Module Main
    Sub Main(args As String())
        SeldaRio.Logging.LogManager.SetUpDefaultListeners()
        Dim Sync As New UserSyncHandler(New IO.DirectoryInfo(If(args.Length > 0, args(0), Environment.CurrentDirectory)))
        Dim Ended As New Threading.ManualResetEvent(False)
        AddHandler Console.CancelKeyPress, Sub(s, e)
                                               e.Cancel = True
                                               Ended.Set()
                                           End Sub
        Sync.StartSync()
        Ended.WaitOne()
        Sync.EndSync()
    End Sub
End Module
