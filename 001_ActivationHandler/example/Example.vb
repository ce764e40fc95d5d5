''' <summary>
''' Starts the activation library: logger, licence state, then the activation dialog
''' (frmActivationOffline when the command line says "offline").
''' </summary>
Module Example
    ''' <summary>
    ''' The logger is started before any licence check, so the checks and the dialog can write to
    ''' the log.
    ''' </summary>
    Sub Main(ByVal args As String())
        Logger.Instance().Start(AppDomain.CurrentDomain.BaseDirectory, "ActivationExample.log", "ActivationExample_bak.log", LogLevel.Info, 1048576, 2000)
        ' Soft_Type and Version_Number are set before IsActivatedNew because the tests show that
        ' it throws when the version is empty.
        ActivationManager.Instance.Soft_Type = Data.Soft_Facebook
        ActivationManager.Instance.Version_Number = My.Application.Info.Version.ToString(3)

        ' There are three outcomes: false means the trial is over, true with Is30DaysTrial means a
        ' trial with RemainingDays left, and anything else means activated.
        If Not ActivationManager.Instance.IsActivatedNew() Then
            Console.WriteLine("Licence: trial expired")
        ElseIf ActivationManager.Instance.Is30DaysTrial Then
            Console.WriteLine("Licence: trial, " & ActivationManager.Instance.RemainingDays & " days left")
        Else
            Console.WriteLine("Licence: activated")
        End If

        Application.EnableVisualStyles()
        ' The Length check guards an empty argument list, and the comparison is case-sensitive, so
        ' "Offline" opens the online form.
        If args.Length > 0 AndAlso args(0) = "offline" Then
            Application.Run(New frmActivationOffline())
        Else
            Application.Run(New frmActivation())
        End If
        ' Application.Run blocks until the dialog closes, so the log is stopped only after that.
        Logger.Instance().Stop()
    End Sub
End Module
