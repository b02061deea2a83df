Module Module1
    Sub main()
        Share = True
        System.Windows.Forms.Application.Run(New Form2)
    End Sub
End Module
