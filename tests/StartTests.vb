Imports System.Collections.ObjectModel
Imports 計算練習.My

Public Class StartTests
    ''' <summary>The program's own start, given the command line that a user would type.</summary>
    Private Class Start
        Inherits MyApplication

        Function Drill(ParamArray args As String()) As Form
            InternalCommandLine = New ReadOnlyCollection(Of String)(args)
            OnCreateMainForm()
            Return MainForm
        End Function
    End Class

    <Fact>
    Sub CommandLineNamesTheDrill()
        Dim start As New Start
        Assert.Same(MyProject.Forms.Form11, start.Drill())
        Assert.Same(MyProject.Forms.Form31, start.Drill("31"))
        Assert.Same(MyProject.Forms.Form41, start.Drill("41"))
        Assert.Same(MyProject.Forms.Form51, start.Drill("51"))
        Assert.Same(MyProject.Forms.Form11, start.Drill("12"))
    End Sub
End Class
