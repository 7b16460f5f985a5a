' Two button layouts, YesNo and Ok; YesNo has underlying value 0.
Namespace AutoCloseMsgBox
Public Enum Buttons
    YesNo
    Ok
End Enum
End Namespace
