''' <summary>
''' Book languages numbered 0 through 3, one held by each Livro.
''' </summary>
Public Enum Idiomas As Integer
    Inglês = 0
    Italiano = 1
    Espanhol = 2
    Português = 3
End Enum
