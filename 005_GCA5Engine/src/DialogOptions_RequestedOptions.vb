''' <summary>
''' Passed with a plugin's request to edit its run-specific options: the options to show, and
''' whether the user cancelled the dialog.
''' </summary>
Public Class DialogOptions_RequestedOptions
    Public Property RunSpecificOptions As SheetOptionsManager
    Public Property Canceled As Boolean = False
End Class
