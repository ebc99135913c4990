' SUBSTITUTO (stand-in) do IconButton do FontAwesome.Sharp, que o NuGet não serve aqui: um Button com
' as propriedades Icon* que os ecrãs usam, guardadas sem desenhar o ícone.

Public Enum IconChar
    Tag
    Print
End Enum

Public Enum IconFont
    Auto
End Enum

Public Class IconButton
    Inherits Button

    Public Property IconChar As IconChar
    Public Property IconColor As Color
    Public Property IconFont As IconFont
    Public Property IconSize As Integer
End Class
