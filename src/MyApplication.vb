Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' The drill named by the first command-line argument (11, 31, 41 or 51) is the main form;
        ''' none or any other gives Form11.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Select Case If(CommandLineArgs.Count > 0, CommandLineArgs(0), "")
                Case "31"
                    MainForm = Form31
                Case "41"
                    MainForm = Form41
                Case "51"
                    MainForm = Form51
                Case Else
                    MainForm = Form11
            End Select
        End Sub
    End Class
End Namespace
