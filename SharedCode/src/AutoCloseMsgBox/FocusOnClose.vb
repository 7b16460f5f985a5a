' Four focus targets; the bracketed Default escapes the Visual Basic keyword.
Namespace AutoCloseMsgBox
Public Enum FocusOnClose
    YesBttn
    NoBttn
    OkBttn
    [Default]
End Enum
End Namespace
