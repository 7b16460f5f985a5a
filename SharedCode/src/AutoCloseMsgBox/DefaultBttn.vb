' Four choices; Default needs brackets because it is a Visual Basic keyword.
Namespace AutoCloseMsgBox
Public Enum DefaultBttn
    Yes
    No
    Ok
    [Default]
End Enum
End Namespace
