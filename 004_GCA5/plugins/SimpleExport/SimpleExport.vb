Imports GCA5.Interfaces
Imports GCA5Engine

''' <summary>
''' Exports the characters of the party to a plain text file: the lines of the plain text sheet,
''' with a blank line between characters.
''' </summary>
Public Class SimpleExport
    Implements IExportSheet

    ''' <summary>
    ''' Declared only to meet IExportSheet; nothing in this class raises it.
    ''' </summary>
    Public Event RequestRunSpecificOptions(ByVal sender As IBasicPlugin, ByVal e As DialogOptions_RequestedOptions) Implements IExportSheet.RequestRunSpecificOptions

    Public Function PluginName() As String Implements IPluginBase.PluginName
        Return "Simple Text Export"
    End Function

    Public Function PluginDescription() As String Implements IPluginBase.PluginDescription
        Return "Exports name, points, and each trait list with its traits and their points to a text file."
    End Function

    Public Function PluginVersion() As String Implements IPluginBase.PluginVersion
        Return "1.0"
    End Function

    ''' <summary>
    ''' There are no options here, so this method and CreateOptions have nothing to upgrade or
    ''' create.
    ''' </summary>
    Public Sub UpgradeOptions(ByVal Options As SheetOptionsManager) Implements IBasicPlugin.UpgradeOptions
    End Sub

    Public Sub CreateOptions(ByVal Options As SheetOptionsManager) Implements IBasicPlugin.CreateOptions
    End Sub

    ''' <summary>Nothing to ask before the file is chosen.</summary>
    Public Function PreviewOptions(ByVal Options As SheetOptionsManager) As Boolean Implements IExportSheet.PreviewOptions
        Return True
    End Function

    Public Function SupportedFileTypeFilter() As String Implements IExportSheet.SupportedFileTypeFilter
        ' Label and pattern pairs are separated by '|', with text files first and all files
        ' second.
        Return "Text files (*.txt)|*.txt|All files (*.*)|*.*"
    End Function

    Public Function PreferredFilterIndex() As Integer Implements IExportSheet.PreferredFilterIndex
        ' Counting from 1, as file dialog filter indexes do, this selects the text files pair.
        Return 1
    End Function

    Public Function GenerateExport(ByVal Party As Party, ByVal TargetFilename As String, ByVal Options As SheetOptionsManager) As Boolean Implements IExportSheet.GenerateExport
        Dim Text As New List(Of String)
        For Each c In SheetText.Characters(Party)
            ' The separator is added only after something has been written, so the file has no
            ' leading blank line. Two characters give A's lines, one blank line, then B's lines.
            If Text.Count > 0 Then Text.Add("")
            ' Only the text of each line is kept, and the trait paired with it is dropped.
            ' ShowPoints keeps its default of True, so points are always written.
            Text.AddRange(SheetText.Lines(c).Select(Function(l) l.Key))
        Next
        ' WriteAllLines creates or overwrites the file, and an I/O error reaches the caller as an
        ' exception rather than as False.
        IO.File.WriteAllLines(TargetFilename, Text)
        Return True
    End Function

End Class
