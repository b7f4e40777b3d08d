Imports C1.C1Preview
Imports GCA5.Interfaces
Imports GCA5Engine

''' <summary>
''' A plain text character sheet: each character of the party starts a page and goes on over as
''' many pages as its lines need. Each line is a RenderText on its page, with the line's text in
''' UserData too, or for a trait a SheetActionField that lets the Sheet view select and edit it.
''' </summary>
Public Class SimpleSheet
    Implements IPrinterSheet

    ' Document units are 1/300 inch: a line is 1/6 inch high.
    Private Const LineHeight As Double = 50

    Public Event RequestRunSpecificOptions(ByVal sender As IBasicPlugin, ByVal e As DialogOptions_RequestedOptions) Implements IPrinterSheet.RequestRunSpecificOptions

    Public Function PluginName() As String Implements IPluginBase.PluginName
        Return "Simple Text Sheet"
    End Function

    Public Function PluginDescription() As String Implements IPluginBase.PluginDescription
        Return "A plain text sheet: name, points, and each trait list with its traits and their points."
    End Function

    Public Function PluginVersion() As String Implements IPluginBase.PluginVersion
        Return "1.0"
    End Function

    Public Sub UpgradeOptions(ByVal Options As SheetOptionsManager) Implements IBasicPlugin.UpgradeOptions
    End Sub

    Public Sub CreateOptions(ByVal Options As SheetOptionsManager) Implements IBasicPlugin.CreateOptions
        Options.AddOption(New SheetOption("TraitLines", OptionType.oHeader, "Trait lines"))
        Options.AddOption(New SheetOption("ShowPoints", OptionType.oTrueFalse, "Show each trait's points?"))
    End Sub

    Public Function GeneratePrinterDocument(ByVal Party As Party, ByVal PageSettings As C1PageSettings, ByVal Options As SheetOptionsManager) As C1PrintDocument Implements IPrinterSheet.GeneratePrinterDocument
        Dim Doc As New C1PrintDocument
        If PageSettings IsNot Nothing Then Doc.PageLayout.PageSettings.AssignFrom(PageSettings)
        ' Lines run inside the margins of a Letter page, the print document's paper (the printer's
        ' own page settings can't be read where no printer is installed).
        Dim ps As C1PageSettings = Doc.PageLayout.PageSettings
        Dim Width As Double = If(ps.Landscape, 11, 8.5) * 300, Height As Double = If(ps.Landscape, 8.5, 11) * 300
        Dim LeftEdge As Double = C1PageSettings.Inches(ps.LeftMargin) * 300, Top As Double = C1PageSettings.Inches(ps.TopMargin) * 300
        Dim LineWidth As Double = Width - LeftEdge - C1PageSettings.Inches(ps.RightMargin) * 300
        Dim Bottom As Double = Height - C1PageSettings.Inches(ps.BottomMargin) * 300

        For Each c In SheetText.Characters(Party)
            Dim CurPage As Page = Nothing
            Dim Y As Double = Bottom
            For Each Line In SheetText.Lines(c, Options.ValueTrueFalse("ShowPoints"))
                If Y + LineHeight > Bottom Then
                    CurPage = New Page
                    Doc.Pages.Add(CurPage)
                    Y = Top
                End If
                Dim ro As New RenderText With {.Text = Line.Key}
                If Line.Value Is Nothing Then
                    ro.UserData = Line.Key
                Else
                    ro.UserData = New SheetActionField With {.ActionObject = Line.Value, .ActionType = SheetAction.EditTrait, .Text = Line.Key}
                End If
                CurPage.Fragments.Add(New RenderFragment(ro, New RectangleD(LeftEdge, Y, LineWidth, LineHeight)))
                Y += LineHeight
            Next
        Next
        Doc.Generate()
        Return Doc
    End Function

End Class
