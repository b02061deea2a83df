Module Module1
    Sub main()
        ' Once the trial has ended, ShareReg's Application.Exit in Form2_Load closes the window
        ' while it is still being made, and the error that Mono raises for it is skipped.
        On Error Resume Next
        Share = True
        System.Windows.Forms.Application.Run(New Form2)
    End Sub
End Module
