' Three dialog kinds: Question, OkOnly and OkCancel, numbered 0 to 2.
Namespace AutoCloseMsgBox
Public Enum DialogType
    Question
    OkOnly
    OkCancel
End Enum
End Namespace
