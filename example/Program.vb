' Does the Silverlight plug-in's part: starts App, prints its page as text and hands it the
' commands typed on standard input, one a line, until quit or the end of input.
Imports System.Windows

Module Program
    Sub Main()
        Dim app As New SilverLight_DataGrid.App()
        app.RaiseStartup()
        Console.WriteLine(app.RootVisual)
        Dim line = Console.ReadLine()
        While line IsNot Nothing AndAlso line <> "quit"
            Try
                Perform(app.RootVisual, line.Split(" "c, 4))
            Catch ex As Exception
                ' Unhandled, the exception stops the application, as the plug-in does.
                If Not app.RaiseUnhandledException(ex) Then Exit While
            End Try
            Deployment.Current.Dispatcher.RunQueued()
            Console.WriteLine(app.RootVisual)
            line = Console.ReadLine()
        End While
        app.RaiseExit()
    End Sub

    ' words: the command, an element's x:Name, then its row, key or column, then the typed text.
    Sub Perform(ByVal page As FrameworkElement, ByVal words() As String)
        Dim element As Object = page.FindName(words(1))
        Select Case words(0)
            Case "click"
                element.PerformClick()
            Case "select"
                element.SelectedItem = CType(element.ItemsSource, IEnumerable).Cast(Of Object)().ElementAt(CInt(words(2)) - 1)
            Case "key"
                element.PressKey([Enum].Parse(Of Input.Key)(words(2)))
            Case "edit"
                element.BeginEdit()
                element.TypeInCell(words(2), words(3))
            Case "commit"
                element.CommitEdit()
            Case Else
                Throw New ArgumentException("Unknown command: " & words(0))
        End Select
    End Sub
End Module
