Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports SilverLight_DataGrid
Imports Xunit

Public Class PageTests
    ''' <summary>
    ''' xUnit builds a new PageTests for each Fact, so every test starts with its own App and
    ''' freshly loaded page; Deployment.Current and its Dispatcher queue are shared statics, though,
    ''' and outlive the instance.
    ''' </summary>
    Private ReadOnly app As New App()
    Private ReadOnly grid As DataGrid

    ' App started as the plug-in starts it.
    Public Sub New()
        app.RaiseStartup()
        grid = CType(app.RootVisual.FindName("DataGrid1"), DataGrid)
    End Sub

    ' The grid's rows as its text screen shows them, without the header line.
    Private Function Rows() As String()
        ' DataGrid.ToString puts the column header on the first line, which Skip(1) drops; each
        ' remaining line starts with ">" for the selected row or a space, then the 1-based number
        ' padded to two, so the fourth unselected row begins "  4 |".
        Return grid.ToString().Split(Environment.NewLine).Skip(1).ToArray()
    End Function

    Private Sub SelectRow(ByVal number As Integer)
        ' Rows are counted from 1, as on the screen, so number 5 takes ElementAt(4) of
        ' ItemsSource.
        grid.SelectedItem = grid.ItemsSource.Cast(Of Object)().ElementAt(number - 1)
    End Sub

    Private Sub Click(ByVal name As String)
        CType(app.RootVisual.FindName(name), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub StartShowsTenBooksAndHighlightsPoetry()
        Dim screen = app.RootVisual.ToString()
        Assert.StartsWith("Catálogo de Livros" & Environment.NewLine & "Ações:" & Environment.NewLine & "[Incluir]" & Environment.NewLine & "[Remover]", screen)
        Assert.Contains("    Titulo | Autor | Paginas | Categoria | Editor | Idioma", screen)
        Assert.Equal(10, Rows().Length)
        ' Only rows whose Background was set print a brush, and "#" appears nowhere else on a row;
        ' #FFFFFF00 is how Colors.Yellow prints, so only these three rows are highlighted and
        ' given height 40.
        Assert.Equal({"  4 | Fernando Pessoa  |  | 150 | Poesias | Editora D | Português | #FFFFFF00 | height 40",
                      "  6 | Poesias de Jorge Amado  | Jorge Amado | 250 | Poesias | Editora E | Português | #FFFFFF00 | height 40",
                      "  9 | Poeias de Carlos Drummond de Andrade  | Carlos Durmmond de Andrade | 250 | Poesias | Editora VB | Português | #FFFFFF00 | height 40"},
                     Rows().Where(Function(row) row.Contains("#")))
    End Sub

    <Fact>
    Public Sub AddButtonAndInsertKeyAppendEmptyBook()
        Click("AddButton")
        ' "11" already has two digits, so PadLeft adds nothing and the leading space is only the
        ' unselected-row mark.
        Assert.Equal(" 11 |  |  | 0 | Aventura |  | Inglês", Rows().Last())
        grid.PressKey(Key.Insert)
        Assert.Equal(12, Rows().Length)
    End Sub

    <Fact>
    Public Sub RemoveTakesOnlyTheSelectedBook()
        SelectRow(5)
        Dim selected = grid.SelectedItem
        Click("DeleteButton")
        Assert.DoesNotContain(selected, grid.ItemsSource.Cast(Of Object)())
        Assert.Equal(3, Rows().Count(Function(row) row.Contains("ASP, ADO e banco de dados na web")))
        Assert.Null(grid.SelectedItem)
        ' LoadRows reuses row containers by position, so after a removal the later books land in
        ' containers that held other books; this checks that height follows the book's category
        ' and is not left over on a reused container.
        Assert.Equal(Rows().Where(Function(row) row.Contains("| Poesias |")), Rows().Where(Function(row) row.Contains("height")))
        ' The selection was cleared when the book went, so a second click with nothing selected
        ' must leave the nine rows unchanged.
        Click("DeleteButton")
        Assert.Equal(9, Rows().Length)
        SelectRow(1)
        grid.PressKey(Key.Delete)
        Assert.StartsWith("  1 | 2001 Uma Odisséia no espaço", Rows()(0))
    End Sub

    <Fact>
    Public Sub KeysActOnlyOutsideCellEdit()
        Click("AddButton")
        SelectRow(11)
        grid.BeginEdit()
        grid.TypeInCell("Titulo", "Dom Casmurro")
        ' While a cell is in edit, Delete and Insert must change nothing: the count stays 11 and
        ' row 11 keeps its ">" mark and the typed title.
        grid.PressKey(Key.Delete)
        grid.PressKey(Key.Insert)
        Assert.Equal(11, Rows().Length)
        Assert.StartsWith(">11 | Dom Casmurro |", Rows().Last())
        grid.CommitEdit()
        grid.PressKey(Key.Delete)
        Assert.Equal(10, Rows().Length)
        grid.PressKey(Key.Insert)
        Assert.Equal(11, Rows().Length)
    End Sub

    <Fact>
    Public Sub UnhandledErrorReachesPageAfterHandlerReturns()
        Dim page As New StringWriter()
        Console.SetError(page)
        ' The handler reports the exception handled at once but only queues the script, so
        ' standard error, which stands for the page's console, stays empty until the dispatcher
        ' runs.
        Assert.True(app.RaiseUnhandledException(New Exception("say ""no""" & vbCrLf & "now")))
        Assert.Equal("", page.ToString())
        Deployment.Current.Dispatcher.RunQueued()
        Assert.Equal("throw new Error(""Unhandled Error in Silverlight Application say 'no'\nnow"");" & Environment.NewLine, page.ToString())
    End Sub
End Class
