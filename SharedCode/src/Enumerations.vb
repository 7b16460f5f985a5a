' Defines the column formats as enumeration values zero through four.
Option Explicit On 
Option Strict On

Public Class Enumerations

    Public Enum ColumnFormat
        Characters = 0
        Dates = 1
        Numbers = 2
        LongNumbers = 3
        FileSize = 4
    End Enum

End Class
