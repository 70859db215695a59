' Shows an editable book grid backed by an in-memory observable collection that is filled with
' sample books at construction. The Add and Delete buttons and the Insert and Delete keys all go
' through IncluirLivro and RemoverLivro. Those methods change only the collection, and the grid
' follows its change notifications. A flag is set when cell editing begins and cleared when it
' ends, and the key handler checks it. Poetry rows get a yellow background and a fixed height as
' they load.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Partial Public Class MainPage
    Inherits UserControl

    ''' <summary>
    ''' The single source of the grid's rows; carregaLivros replaces it, so it must be filled before
    ''' it is bound.
    ''' </summary>
    Private livroColecao As New ObservableCollection(Of Livro)

    ''' <summary>
    ''' True from BeginningEdit until CellEditEnded; only the key handler reads it.
    ''' </summary>
    Private cellEditing As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Load first, because carregaLivros swaps in a new collection instance and binding before
        ' it would leave the grid on the discarded empty one.
        carregaLivros()

        DataGrid1.ItemsSource = livroColecao

    End Sub

    Private Sub carregaLivros()
        livroColecao = New ObservableCollection(Of Livro)

        ' The variable is reused, but each block assigns a new instance before setting fields, so
        ' every added row is a separate object.
        Dim l As New Livro
        l.Titulo = "ASP, ADO e banco de dados na web "
        l.Autor = "Paulo Henrique Duarte"
        l.Idioma = Idiomas.Português
        l.Paginas = 250
        l.Editor = "Editora Visual Books"
        l.Categoria = Categoria.Computação
        livroColecao.Add(l)

        l = New Livro()
        l.Titulo = "2001 Uma Odisséia no espaço"
        l.Autor = "Stanley Kubrick"
        l.Idioma = Idiomas.Português
        l.Paginas = 300
        l.Editor = "Editora B"
        l.Categoria = Categoria.Ficção
        livroColecao.Add(l)

        l = New Livro()
        l.Titulo = "A moreninha "
        l.Autor = "Jose de Alencar"
        l.Idioma = Idiomas.Português
        l.Paginas = 200
        l.Editor = "Editora Cs"
        l.Categoria = Categoria.Aventura
        livroColecao.Add(l)

        l = New Livro()
        l.Titulo = "Fernando Pessoa "
        l.Autor = ""
        l.Idioma = Idiomas.Português
        l.Paginas = 150
        l.Editor = "Editora D"
        l.Categoria = Categoria.Poesias
        livroColecao.Add(l)

        l = New Livro()
        l.Titulo = "ASP, ADO e banco de dados na web "
        l.Autor = "Paulo Henrique Duarte"
        l.Idioma = Idiomas.Português
        l.Paginas = 250
        l.Editor = "Editora Visual Books"
        l.Categoria = Categoria.Computação
        livroColecao.Add(l)

        l = New Livro()
        l.Titulo = "Poesias de Jorge Amado "
        l.Autor = "Jorge Amado"
        l.Idioma = Idiomas.Português
        l.Paginas = 250
        l.Editor = "Editora E"
        l.Categoria = Categoria.Poesias
        livroColecao.Add(l)

        l = New Livro()
        l.Titulo = "ASP, ADO e banco de dados na web "
        l.Autor = "Paulo Henrique Duarte"
        l.Idioma = Idiomas.Português
        l.Paginas = 250
        l.Editor = "Editora Visual Books"
        l.Categoria = Categoria.Computação
        livroColecao.Add(l)

        l = New Livro()
        l.Titulo = "Biografia de Roberto Carlos "
        l.Autor = "Jose Lima"
        l.Idioma = Idiomas.Português
        l.Paginas = 280
        l.Editor = "Editora F"
        l.Categoria = Categoria.Biografia
        livroColecao.Add(l)

        l = New Livro()
        l.Titulo = "Poeias de Carlos Drummond de Andrade "
        l.Autor = "Carlos Durmmond de Andrade"
        l.Idioma = Idiomas.Português
        l.Paginas = 250
        l.Editor = "Editora VB"
        l.Categoria = Categoria.Poesias
        livroColecao.Add(l)

        l = New Livro()
        l.Titulo = "ASP, ADO e banco de dados na web "
        l.Autor = "Paulo Henrique Duarte"
        l.Idioma = Idiomas.Português
        l.Paginas = 250
        l.Editor = "Editora Visual Books"
        l.Categoria = Categoria.Computação
        livroColecao.Add(l)
    End Sub


    ''' <summary>
    ''' Rows are recycled as the grid scrolls, so the Else branch clears a yellow background and the
    ''' fixed height left over from an earlier poetry item.
    ''' </summary>
    Private Sub DataGrid1_LoadingRow(ByVal sender As System.Object, ByVal e As System.Windows.Controls.DataGridRowEventArgs) Handles DataGrid1.LoadingRow

        Dim row = TryCast(e.Row.DataContext, Livro)
        If row.Categoria = Categoria.Poesias Then


            e.Row.Background = New SolidColorBrush(Colors.Yellow)
            ' A fixed 40-unit height; the NaN in the Else branch returns the row to automatic
            ' sizing.
            e.Row.Height = 40
        Else
            e.Row.Background = Nothing
            e.Row.Height = Double.NaN
        End If
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        IncluirLivro()
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        RemoverLivro()
    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles DataGrid1.KeyDown
        ' Insert and Delete act only when no cell is in edit mode, so inside an editing cell those
        ' keys keep their text-editing meaning.
        If e.Key = Key.Delete AndAlso cellEditing = False Then
            RemoverLivro()
        ElseIf e.Key = Key.Insert AndAlso cellEditing = False Then
            IncluirLivro()
        End If
    End Sub
    Private Sub IncluirLivro()
        ' Every field is left at its default: the strings are Nothing, Paginas is 0, Categoria is
        ' Aventura and Idioma is Inglês.
        Dim l = New Livro
        ' The collection's notification makes the grid show the new row at the end.
        livroColecao.Add(l)
    End Sub
    Private Sub RemoverLivro()
        ' With no selected row, the method does nothing.
        If DataGrid1.SelectedItem IsNot Nothing Then
            Dim itemSelecionado = TryCast(DataGrid1.SelectedItem, Livro)
            ' Livro does not override Equals, so Remove matches by reference and drops only the
            ' selected instance, even when another row has identical values.
            livroColecao.Remove(itemSelecionado)
        End If
    End Sub

    Private Sub DataGrid1_BeginningEdit(ByVal sender As System.Object, ByVal e As System.Windows.Controls.DataGridBeginningEditEventArgs)
        ' Keyboard add and delete stay blocked until the edit ends.
        cellEditing = True
    End Sub

    Private Sub DataGrid1_CellEditEnded(ByVal sender As System.Object, ByVal e As System.Windows.Controls.DataGridCellEditEndedEventArgs)
        cellEditing = False
    End Sub
End Class
