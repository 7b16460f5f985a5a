' Eight outcomes: Yes, No, Ok and AutoClose, each with an AndFutureIgnore twin.
Namespace AutoCloseMsgBox
Public Enum Result
    Yes
    No
    YesAndFutureIgnore
    NoAndFutureIgnore
    Ok
    OkAndFutureIgnore
    AutoClose
    AutoCloseAndFutureIgnore
End Enum
End Namespace
