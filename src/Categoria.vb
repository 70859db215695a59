''' <summary>
''' Book categories stored as Integer values 0 through 4, one per Livro.
''' </summary>
Public Enum Categoria As Integer
    Aventura = 0
    Ficção = 1
    Computação = 2
    Biografia = 3
    Poesias = 4
End Enum
