' Four icon kinds, Info through Question, numbered 0 to 3.
Namespace AutoCloseMsgBox
Public Enum IconType
    Info
    Exclamation
    Critical
    Question
End Enum
End Namespace
