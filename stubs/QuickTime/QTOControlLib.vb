' Stand-in for QuickTime's control type library (QTOControlLib): a plain stand-in so the program's own
' code runs; not the real QuickTime. The program imports the namespace; AxQTControl.ErrorHandling
' takes these values.
Namespace QTOControlLib

    Public Enum QTErrorHandlingOptionsEnum
        qtErrorHandlingShowMessageBox = 0
        qtErrorHandlingRaiseException = 1
        qtErrorHandlingNone = 2
    End Enum

End Namespace
