' Holds an editable snapshot of one character's options for the options form: tab names, trait
' grouping, rule settings, display flags, and print and export sheet choices. The character-based
' constructor fills every field except CurrentTraitGrouping from a GCACharacter. Tab data is read
' for slots 1 through 12, and the other values come from Character.Settings or from the character
' itself. The parameterless constructor instead gives empty tab names and fresh grouping objects.
' Slot 0 of both arrays is never filled from a character, so code that indexes by tab uses indices
' 1 to 12.
Imports GURPSCharacterAssistant.FrameworkElements
Imports System.Collections.ObjectModel
Imports GCA5Engine
Imports GCA5Engine.Defines
Imports System.Linq
Imports GCA5.Utility

Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    Private Class CharacterOptions

#Region "Declarations"

#Region "Current Character"

        ''' <summary>
        ''' Declared with upper bound 12, so each array has 13 slots, 0 through 12; slot 0 of
        ''' TraitGrouping stays Nothing under both constructors.
        ''' </summary>
        Public UserTraitTabNames(12) As String
        Public TraitGrouping(12) As TraitListGroupingOptions
        Public CharSheet As String = ""
        ''' <summary>
        ''' Keyed by the sheet name itself, so each name appears at most once; the character-based
        ''' constructor replaces this initial instance with a new one.
        ''' </summary>
        Public AltSheets As New Collection
        Public ExportSheet As String = ""
        Public AltExportSheets As New Collection
#End Region

#Region "Rule Options"

        ''' <summary>
        ''' Neither constructor assigns this, so it keeps the default value 0.
        ''' </summary>
        Public Property CurrentTraitGrouping As TraitTypes = 0
        Public Property RuleOf As Integer = 20
        Public Property GlobalRuleOf As Boolean = False
        Public Property UseDiceAddsConversion As Boolean = False
        Public Property ModMultPercents As Boolean = False
        Public Property AllowNonIQOptSpecs As Boolean = False
        Public Property AllowStackingDeflect As Boolean = False
        Public Property AllowStackingFortify As Boolean = False
        Public Property NoDefaultLevelDiscount As Boolean = False
        Public Property FlagOverspentSkills As Boolean = False
        Public Property ApplyDBToActiveDefenses As Boolean = False
        Public Property ShowBreak As Boolean = False
        Public Property ShowMalf As Boolean = False
        Public Property ShowLC As Boolean = False

#End Region

#Region "Display Options"

        Public Property ShowCharacterTraitSymbols As Boolean = False
        Public Property RenderNonLoadoutItemsInactive As Boolean = False
        Public Property GrayOutInactiveItems As Boolean = False
        Public Property IncludeUnassignedItemsInCurrentLoadout As Boolean = False
        Public Property AllowUserTraitOrdering As Boolean = False

#End Region

#End Region

#Region "Logic"

#Region "Constructs"

        Public Sub New(Character As GCACharacter)

#Region "Current Character"

            For i = 1 To 12
                ' Each tab gets a new grouping object filled through the character's CopyTo, so
                ' this slot does not hold a reference to the character's own object.
                TraitGrouping(i) = New TraitListGroupingOptions
                Character.TraitGrouping(i).CopyTo(TraitGrouping(i))
            Next

            ' Tab slot 0 has no character counterpart and is set to empty so it is never Nothing.
            UserTraitTabNames(0) = ""
            For i = 1 To 12
                UserTraitTabNames(i) = Character.CustomTabName(i)
            Next

#End Region

#Region "Rule Options"

            RuleOf = Character.Settings.RuleOf
            GlobalRuleOf = Character.Settings.GlobalRuleOf
            UseDiceAddsConversion = Character.Settings.UseDiceAddsConversion
            ModMultPercents = Character.Settings.ModMultPercents
            AllowNonIQOptSpecs = Character.Settings.AllowNonIQOptSpecs
            AllowStackingDeflect = Character.Settings.AllowStackingDeflect
            AllowStackingFortify = Character.Settings.AllowStackingFortify
            NoDefaultLevelDiscount = Character.Settings.NoDefaultLevelDiscount
            FlagOverspentSkills = Character.Settings.FlagOverspentSkills
            ApplyDBToActiveDefenses = Character.Settings.ApplyDBToActiveDefenses
            ShowBreak = Character.Settings.ShowBreak
            ShowMalf = Character.Settings.ShowMalf
            ShowLC = Character.Settings.ShowLC

#End Region

#Region "Display Options"

            ShowCharacterTraitSymbols = Character.ShowCharacterTraitSymbols
            RenderNonLoadoutItemsInactive = Character.RenderNonLoadoutItemsInactive
            GrayOutInactiveItems = Character.GrayOutInactiveItems
            IncludeUnassignedItemsInCurrentLoadout = Character.IncludeUnassignedItemsInCurrentLoadout
            AllowUserTraitOrdering = Character.AllowUserTraitOrdering

#End Region

#Region "Sheets"

            CharSheet = Character.PrintSheet
            AltSheets = New Collection()

            ' Contains checks by key, so a repeated name in the character's list is skipped,
            ' because adding an existing key to a Collection throws; for example, names A, B, A
            ' leave two entries.
            For Each s As String In Character.AlternatePrintSheets
                If Not AltSheets.Contains(s) Then
                    AltSheets.Add(s, s)
                End If
            Next


            ' Export sheets follow the same de-duplication by key as the print sheets above.
            ExportSheet = Character.ExportSheet
            AltExportSheets = New Collection()

            For Each s As String In Character.AlternateExportSheets
                If Not AltExportSheets.Contains(s) Then
                    AltExportSheets.Add(s, s)
                End If

            Next

#End Region

        End Sub

        ''' <summary>
        ''' Default state: all 13 tab names are empty and tabs 1 to 12 get grouping objects; rule
        ''' and display values keep their declared defaults, such as RuleOf 20.
        ''' </summary>
        Public Sub New()
            For i = 0 To 12
                UserTraitTabNames(i) = ""
            Next

            For i = 1 To 12
                TraitGrouping(i) = New TraitListGroupingOptions
            Next
        End Sub

#End Region

#End Region

    End Class

End Class
