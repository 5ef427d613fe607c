''' <summary>
''' Runs the application's message loop under a MyContext context rather than a main form.
''' </summary>
Module Module1
    Sub main()
        Application.Run(New MyContext())
    End Sub
End Module
