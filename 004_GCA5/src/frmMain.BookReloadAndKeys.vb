Option Strict On
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports C1.Win.C1SuperTooltip
Imports System.Collections.ObjectModel
Imports System.Drawing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
    Implements GCA5Engine.INotify

#Region " Fields "

#End Region 'Fields

#Region " Delegates "

    Delegate Sub SafeLogPrintDelegate(ByVal LogText As String, ByVal Priority As GCA5Engine.Priority)

#End Region 'Delegates

#Region " Methods "

    'Our main window is, of course, where a lot of the work is going 
    'to happen.  Status and error displays will appear here, for the 
    'most part.

  

#End Region 'Methods

#Region " Properties "

#End Region 'Properties

#Region " Methods "

    '
    'Updates the UI to reflect newly loaded content from a book
    '
    Public Sub ReloadLibrariesAffectedByBookChange(ByVal ChangedBook As String)
        Dim ImplicatedLibraryList As New Collection
        Dim [Lib] As GCA5Engine.GCALibrary
        Dim filename As String = ""
        Dim Message As String
        Dim UserResponse As MsgBoxResult
        Dim BookName As String

        ' Only the bare file name is compared, so a book with the same name in any folder counts
        ' as a match.
        BookName = My.Computer.FileSystem.GetName(ChangedBook)

        For Each [Lib] In Sys.Libraries
            'Check all libraries in the system.  
            'If any are affected by the book that was updated, add them to a "to do" 
            'list for reloading.
            If [Lib].IncludesBook(BookName) = True Then
                ' Keyed by library name so that Contains can find the current character's library
                ' after the reload. Two loaded libraries with the same name would make Add throw.
                ImplicatedLibraryList.Add([Lib], [Lib].Name)
            End If
        Next

        ' When no loaded library uses the book, the user is not asked anything.
        If ImplicatedLibraryList.Count > 0 Then
            'Note that this message relies on this function having been called
            'because a library was updated!
            Message = "Currently loaded libraries make use of the book you just updated. Would you like to reload those libraries so that the changes you made will be available" & _
                " to characters immediately?"
            UserResponse = MsgBox(Message, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Reload Affected Libraries?")
            If UserResponse = MsgBoxResult.Yes Then
                'reload the libraries!  Audible warning!
                TooBusyForLoadingCharacters = True
                Me.Cursor = Cursors.WaitCursor
                frmWorking.Font = DisplayConfig.DisplayFont
                frmWorking.Show(Me)

                For Each [Lib] In ImplicatedLibraryList
                    Call modUIAssistance.WorkPrint("Reloading library '" & [Lib].Name & "' . . .", GCA5Engine.Priority.Verbose_Info)
                    ' The file name is read before Clear, so the reload uses the file this library
                    ' was loaded from.
                    filename = [Lib].LibraryFile
                    [Lib].Clear()
                    Call [Lib].LoadLibrary(filename)
                    Call modUIAssistance.WorkPrint(". . . Done.", GCA5Engine.Priority.Informative)

                Next [Lib]

                'now, did I just reload the current character's library?
                'If so, update the UI!
                If ImplicatedLibraryList.Contains(Sys.CurChar.Library.Name) = True Then
                    ' Only the current character's library changes what the main window shows, so
                    ' other reloads leave the UI alone.
                    UpdateUI()
                End If

                ' Undoes the busy state set before the reload loop.
                frmWorking.Close()
                Me.Cursor = Cursors.Default
                TooBusyForLoadingCharacters = False
            End If

        End If

    End Sub

#End Region 'Methods

#Region " Private Methods "


    Private Sub frmMain_KeyUp( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyUp
        If e.KeyCode = Keys.F12 Then

        End If
    End Sub


    Private Sub frmMain_KeyPress( _
ByVal sender As Object, _
ByVal e As System.Windows.Forms.KeyPressEventArgs) _
Handles Me.KeyPress

    End Sub

    Private Sub frmMain_KeyDown( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyDown

    End Sub

#End Region 'Private Methods

End Class
