' Progress states, in order from None at zero to Finished.
Namespace Wellalor.RevitAddin.Tables.Utils
    Public Enum ProgressStatus
        None
        Running
        Canceled
        Finished
    End Enum
End Namespace
