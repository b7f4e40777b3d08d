' Partial form class that carries its state fields and handles construction and disposal: the
' constructor builds the designer controls, and Dispose releases the component container before
' the base form cleans up.
Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private PhantomNonNumberEntered As Boolean = False
    Private Refreshing As Boolean = False
    Private MySelectedChildrenSortOrder As Integer = 0
    Private OriginalChildrenGroupByType As Boolean = False
    Private OriginalChildrenSortOrder As Integer = 0
    Private OriginalChildrenSortByName As Boolean = True
    Private OriginalChildrenSortByPoints As Boolean = False
    Private OriginalChildrenSortByTag As Boolean = False
    Private OriginalChildrenTagForSorting As String = ""

    'Form level variables
    Public Canceled As Boolean = True
    Public ChildSortChanged As Boolean = False
    Public BaseMyDocsFolder As String = ""
    Public UserPluginBin As String = ""
    Public UserLibraryBin As String = ""
    Public UserBookBin As String = ""
    Public UserCharacterBin As String = ""
    Public UserImageBin As String = ""

    ''' <summary>
    ''' InitializeComponent creates the form's controls, so it runs before any other code touches
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even when disposing the components throws.
        Try
            ' The components container is released only on an explicit Dispose, and only if it was
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
