''' <summary>
''' A plain book record: six properties that read and write private backing fields, with no
''' validation and no change notification.
''' </summary>
Public Class Livro

    ''' <summary>
    ''' Titulo, Autor and Editor start as Nothing until they are set, as in rows added empty from
    ''' the grid.
    ''' </summary>
    Private m_Titulo As String
    Public Property Titulo() As String
        Get
            Return m_Titulo
        End Get
        Set(ByVal value As String)
            m_Titulo = value
        End Set
    End Property

    Private m_Autor As String
    Public Property Autor() As String
        Get
            Return m_Autor
        End Get
        Set(ByVal value As String)
            m_Autor = value
        End Set
    End Property

    ''' <summary>
    ''' Not range-checked, so a page count of zero or below is stored as given.
    ''' </summary>
    Private m_Paginas As Integer
    Public Property Paginas() As Integer
        Get
            Return m_Paginas
        End Get
        Set(ByVal value As Integer)
            m_Paginas = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults to 0, which is Categoria.Aventura, when it is never assigned.
    ''' </summary>
    Private m_Categoria As Categoria
    Public Property Categoria() As Categoria
        Get
            Return m_Categoria
        End Get
        Set(ByVal value As Categoria)
            m_Categoria = value
        End Set
    End Property

    Private m_Editor As String
    Public Property Editor() As String
        Get
            Return m_Editor
        End Get
        Set(ByVal value As String)
            m_Editor = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults to 0, so a new Livro reports Idiomas.Inglês until it is assigned.
    ''' </summary>
    Private m_Idioma As Idiomas
    Public Property Idioma() As Idiomas
        Get
            Return m_Idioma
        End Get
        Set(ByVal value As Idiomas)
            m_Idioma = value
        End Set
    End Property

End Class
