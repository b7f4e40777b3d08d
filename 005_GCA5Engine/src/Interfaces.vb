''' <summary>
''' Holds no members; constructing it has no effect.
''' </summary>
Public Class Interfaces

    Public Sub New()
    End Sub

End Class

''' <summary>
''' An object that holds tags by name (traits, modifiers, modes, library traits, the character):
''' read and written through TagItem, or all at once through TagDictionaryExpanded.
''' </summary>
Public Interface ITaggedObject
    Default Property TagItem(ByVal Tag As String) As String
    ReadOnly Property TagDictionaryExpanded As Dictionary(Of String, String)
End Interface

''' <summary>
''' An object kept in the trait collections, known by its IDKey.
''' </summary>
Public Interface ICollectibleObject
    Property IDKey As Long
End Interface

''' <summary>
''' An object that modifiers can be applied to (a trait or a modifier).
''' </summary>
Public Interface IModifiableObject
    Property Mods As MultiSortedModCollection
    Default Property TagItem(ByVal Tag As String) As String
    ReadOnly Property OwnerObject As Object
    Property IDKey As Long
    ReadOnly Property FullNameTL As String
    ReadOnly Property CollectionKey As String
    Sub Calculate()
End Interface

''' <summary>
''' The main window, as the engine and its dialogs reach it.
''' </summary>
Public Interface INotify
    Sub Notify(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.Low)
    Sub LogPrint(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.Informational)
    Sub LogClear()
    Sub InfoLogPrint(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.Informational)
    Sub InfoLogClear()
    Sub InfoCopy()
    Sub WorkPrintAndNotify(ByVal LogText As String, Optional ByVal Priority As Priority = Priority.Informational)
    Sub WorkingStart(ByVal NumberOfSteps As Integer, ByVal Caption As String)
    Sub WorkingNextStep()
    Sub WorkingEnd()
    Sub ListsChanged(ByVal sender As GCACharacter, Optional ByVal IgnoreWait As Boolean = False)
    Sub ListsChanged(Optional ByVal IgnoreWait As Boolean = False)
    Sub RefreshDisplay(ByVal RequestingChar As GCACharacter)
    Sub HandleOptionsRequest(ByVal sender As Object, ByVal e As DialogOptions_RequestedOptions)
    Sub InsertMRUItem(ByVal FileName As String)
    Sub UpdateMRUFiles()
    Function ShowLibrary(Optional ByVal AsDialog As Boolean = False) As String
    Function ShowCharLibrary() As String
    Sub ReloadCurCharLibrary()
    Sub ShowOptions()
    Sub ShowSheetOptions()
    Sub ShowDisplayPrefs()
    Sub ShowSystemColors()
    Sub ShowUnifiedLayout()
    Sub ShowCharacterTags()
    Sub ShowCampaignSettings()
    Sub ShowCampaignLog()
    Sub ShowPointsBar()
    Sub HidePointsBar()
    Sub ClearUI()
    Sub PrintToInfoPanel(ByVal TextToPrint As String)
    Sub PrintRTFToInfoPanel(ByVal RTFToPrint As String)
    Sub InfoPrint(ByVal SelectedItems As Collection)
End Interface

''' <summary>
''' A window that shows the engine's work log (modUIAssistance.WorkPrint).
''' </summary>
Public Interface IWorkPrinter
    Sub WorkPrint(ByVal LogText As String, ByVal Priority As Priority)
    Sub Refresh()
End Interface
