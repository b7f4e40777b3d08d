' Builds a vertical stack of editor controls, one for each sheet option held by a
' SheetOptionsManager, and forwards every edit as a single event. Assigning SheetOptions or
' calling RefreshDisplay runs RefreshForm. RefreshForm disposes the old controls, walks options 1
' to OptionCount and picks a control class from each option's type (and, for captions, from the
' prompt prefix). It stacks the controls by a running top offset and places them either in the
' panel or in the most recent miser block. Each option editor has its ValueChanged routed to
' ValueChanged, which raises OptionValueChanged with that control's SheetOption.
Option Strict Off
Imports GCA5.Interfaces
Imports GCA5Engine

''' <summary>
''' Collection of SheetOptions in a scrollable panel
''' </summary>
''' <remarks></remarks>
Public Class usrSheetOptionsPanel
  ''' <summary>
  ''' Raised once for each change reported by any generated editor control; handlers receive the
  ''' SheetOption the control edits, not the control itself.
  ''' </summary>
  Public Event OptionValueChanged As OptionValueChangedEventHandler

  Public Delegate Sub OptionValueChangedEventHandler(ByVal sender As SheetOption)

    ''' <summary>
    ''' Can be Nothing until a manager is assigned. RefreshForm treats Nothing as "no options"
    ''' rather than failing.
    ''' </summary>
    Private MySheetOptions As SheetOptionsManager

    ''' <summary>
    ''' Every assignment rebuilds the panel at once, including reassigning the same manager or
    ''' assigning Nothing.
    ''' </summary>
    Friend Property SheetOptions As SheetOptionsManager
        Get
            Return MySheetOptions
        End Get
        Set(ByVal value As SheetOptionsManager)
            ' The field must be stored before RefreshForm runs, because RefreshForm reads
            ' MySheetOptions rather than taking a parameter.
            MySheetOptions = value
            RefreshForm()
        End Set
    End Property

    ''' <summary>
    ''' Read only inside RefreshForm when a Color option is built. Changing it does not rebuild
    ''' anything, so call RefreshDisplay afterwards for it to take effect.
    ''' </summary>
    Private _UseNewColorControl As Boolean = False
    Public Property UseNewColorControl As Boolean
        Get
            Return _UseNewColorControl
        End Get
        Set(value As Boolean)
            _UseNewColorControl = value
        End Set
    End Property

    Private Sub RefreshForm()
    ' With no manager, the method leaves before the panel is cleared. The previously built
    ' controls stay in place, with the red message shown above them.
    If MySheetOptions Is Nothing Then
      Me.lblLoading.Text = "No options."
      Me.lblLoading.ForeColor = Color.Red
      Me.lblLoading.Show()
      Exit Sub
    End If

        ' Starts as the clamped panel width. Once a miser block appears, it is replaced by that
        ' block's SuggestedChildObjectWidth and is not restored for the rest of the loop.
        Dim boxwidth As Integer
        ' Running vertical offset. Each option control advances it by its own height. A miser
        ' block is placed at the current value without advancing it.
        Dim CurrentTop As Integer
        Dim Row As Integer
        ' The current miser block. Once set, it is never reset to Nothing inside the loop, so
        ' every option after the first MiserBox goes into the latest block instead of the panel.
        Dim pul As MiserOptionsBlock = Nothing

      ' Options are addressed 1-based and inclusive up to OptionCount. A count of zero skips the
      ' loop and leaves an empty panel.
      Dim Minrow As Integer = 1
      Dim Maxrow As Integer = MySheetOptions.OptionCount

    'What width?
    Dim w As Integer
    ' Subtracts the panel padding, two 3-pixel margins and 20 for the scroll bar. Example: client
    ' width 600 with padding 5 on each side gives 600-5-5-3-3-20 = 564, which the next lines clamp
    ' to 480.
    w = pnlOptions.ClientSize.Width - pnlOptions.Padding.Left - pnlOptions.Padding.Right - 3 - 3 - 20 'padding in the form plus Scroll widths
    ' Keeps the width between 300 and 480. A narrow panel (for example 250 wide) still produces
    ' 300-wide controls, so the panel scrolls horizontally.
    If w < 300 Then w = 300
    If w > 480 Then w = 480
    boxwidth = w

      Me.lblLoading.Text = "Loading options, please wait..."
      Me.lblLoading.ForeColor = Color.Red
      Me.lblLoading.Show()
      ' Refresh repaints the label immediately, because the build loop below runs on the UI thread
      ' and no paint messages are handled until it finishes.
      Me.lblLoading.Refresh()
      Cursor = Cursors.WaitCursor

      ' Suspends layout so adding many controls does not trigger a layout pass each time. It is
      ' paired with ResumeLayout after the loop.
      pnlOptions.SuspendLayout()
      ' Disposing a child removes it from its parent's Controls collection. Walking from the last
      ' index down keeps the remaining indices valid while the collection shrinks.
      For i As Integer = pnlOptions.Controls.Count - 1 To 0 Step -1
        pnlOptions.Controls(i).Dispose()
      Next
      pnlOptions.Controls.Clear()

      ' The stack restarts at the top of the panel on every rebuild.
      CurrentTop = 0

      For Row = Minrow To Maxrow
              ' The option's type selects the editor class. Types not listed fall into Case Else
              ' and produce no control and no vertical space.
              Select Case MySheetOptions.Type(Row)

                  Case OptionType.Caption 'Text Caption
                      ' Captions are split by a lower-cased prompt prefix. A prompt starting with
                      ' "[image" gets an image caption, "[bb]" or "[bbcode]" gets a BBCode
                      ' caption, and anything else gets a plain caption. The "[image" test has no
                      ' closing bracket, so any longer word after it also matches.
                      If MySheetOptions.SheetOption(Row).UserPrompt.ToLower.StartsWith("[image") Then
                          Dim o As New usrSheetOptionImageCaption
                          ' Each editor follows the same sequence: hook ValueChanged, copy the
                          ' panel font, bind the SheetOption, position and size the control, add
                          ' it to the block or the panel, then advance CurrentTop by the control's
                          ' height.
                          AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                          o.Font = Font
                          o.SheetOption = MySheetOptions.SheetOption(Row)
                          o.Top = CurrentTop
                          o.Left = pnlOptions.Padding.Left
                          o.Width = boxwidth
                          o.Visible = True
                          If pul Is Nothing Then
                              pnlOptions.Controls.Add(o)
                          Else
                              pul.Controls.Add(o)
                          End If

                          ' Height is read after SheetOption and Width are set, so the next
                          ' control goes below whatever size this one ends up with.
                          CurrentTop += o.Height
                      ElseIf MySheetOptions.SheetOption(Row).UserPrompt.ToLower.StartsWith("[bb]") OrElse
                             MySheetOptions.SheetOption(Row).UserPrompt.ToLower.StartsWith("[bbcode]") Then
                          Dim o As New usrSheetOptionCaptionBBcode
                          AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                          o.Font = Font
                          o.SheetOption = MySheetOptions.SheetOption(Row)
                          o.Top = CurrentTop
                          o.Left = pnlOptions.Padding.Left
                          o.Width = boxwidth
                          o.Visible = True
                          If pul Is Nothing Then
                              pnlOptions.Controls.Add(o)
                          Else
                              pul.Controls.Add(o)
                          End If

                          CurrentTop += o.Height
                      Else
                          Dim o As New usrSheetOptionCaption
                          AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                          o.Font = Font
                          o.SheetOption = MySheetOptions.SheetOption(Row)
                          o.Top = CurrentTop
                          o.Left = pnlOptions.Padding.Left
                          o.Width = boxwidth
                          o.Visible = True
                          If pul Is Nothing Then
                              pnlOptions.Controls.Add(o)
                          Else
                              pul.Controls.Add(o)
                          End If

                          CurrentTop += o.Height
                      End If
                  ' A MiserBox row starts a new block rather than an editor. The block is always
                  ' added straight to the panel, so a later block sits beside the earlier one in
                  ' the panel rather than inside it.
                  Case OptionType.MiserBox 'Starting Points Title
                      Dim so As SheetOption = MySheetOptions.SheetOption(Row)
                      pul = New MiserOptionsBlock
                      Me.pnlOptions.Controls.Add(pul)

                      Dim ts As String
                      ts = ""
                      ' The block title comes from the option's Value. A missing value gives an
                      ' empty title.
                      If so.Value Is Nothing Then
                          'do nothing
                      Else
                          ts = so.Value.ToString
                          ' A Value whose ToString is the bare object type name is treated as
                          ' having no title text.
                          If ts.ToLower = "system.object" Then
                              ts = ""
                          End If
                      End If

                      pul.Title = ts
                      pul.Prompt = so.UserPrompt
                      pul.Top = CurrentTop
                      pul.Left = pnlOptions.Padding.Left
                      ' The block uses the clamped panel width w, not boxwidth, so each block
                      ' spans the full width even after an earlier block narrowed boxwidth.
                      pul.Width = w
                      pul.Visible = True
                      pul.BoxColor = so.DisplayFormat.BackColor
                      pul.ContentBackColor = Color.White
                      pul.TitleBackColor = so.DisplayFormat.BackColor
                      pul.TitleForeColor = so.DisplayFormat.ForeColor
                      pul.PromptForeColor = so.DisplayFormat.BoxDescriptionForeColor
                      pul.PromptBackColor = so.DisplayFormat.BoxDescriptionBackColor
                      ' Controls that follow take the width the block suggests for its children,
                      ' which fits them inside the block's frame.
                      boxwidth = pul.SuggestedChildObjectWidth
                  Case OptionType.Header 'Text Header
                      Dim o As New usrSheetOptionHeader
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height

                  Case OptionType.Color 'Color
                      ' Both branches bind the same SheetOption and differ only in the color
                      ' editor class. The choice is fixed when the panel is built.
                      If UseNewColorControl Then
                          Dim o As New usrSheetOptionColorNew
                          AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                          o.Font = Font
                          o.SheetOption = MySheetOptions.SheetOption(Row)
                          o.Top = CurrentTop
                          o.Left = pnlOptions.Padding.Left
                          o.Width = boxwidth
                          o.Visible = True
                          If pul Is Nothing Then
                              pnlOptions.Controls.Add(o)
                          Else
                              pul.Controls.Add(o)
                          End If
                          CurrentTop += o.Height
                      Else
                          Dim o As New usrSheetOptionColor
                          AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                          o.Font = Font
                          o.SheetOption = MySheetOptions.SheetOption(Row)
                          o.Top = CurrentTop
                          o.Left = pnlOptions.Padding.Left
                          o.Width = boxwidth
                          o.Visible = True
                          If pul Is Nothing Then
                              pnlOptions.Controls.Add(o)
                          Else
                              pul.Controls.Add(o)
                          End If
                          CurrentTop += o.Height
                      End If
                  Case OptionType.Font 'font
                      Dim o As New usrSheetOptionFont
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height
                  Case OptionType.Text 'free text
                      Dim o As New usrSheetOptionText
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height
                  Case OptionType.TrueFalseBox 'true false
                      Dim o As New usrSheetOptionTrueFalse
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      ' For yes/no options AsYesNo is set before SheetOption is bound, so the
                      ' control has its mode before it loads the value.
                      o.AsYesNo = True
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height
                  Case OptionType.OnOffBox
                      Dim o As New usrSheetOptionTrueFalse
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      ' On/off options reuse the true/false control. Here AsYesNo is cleared only
                      ' after binding and adding, so the control loads its value while still in
                      ' its default mode.
                      o.AsYesNo = False
                      CurrentTop += o.Height
                  Case OptionType.SimpleListBox 'list
                      Dim o As New usrSheetOptionList
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height
                  Case OptionType.ListBoxNumbered
                      Dim o As New usrSheetOptionList
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      ' Numbered lists reuse the plain list control, with AsListNumber turned on
                      ' before the option is bound.
                      o.AsListNumber = True
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height
                  Case OptionType.ListFlag
                      Dim o As New usrSheetOptionListFlag
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height
                  Case OptionType.ArrayList 'array list
                      Dim o As New usrSheetOptionListArray
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height
                  Case OptionType.OrderedListBox
                      Dim o As New usrSheetOptionListOrdered
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height
                  Case OptionType.SelectedOrdered 'list
                      Dim o As New usrSheetOptionListSelectedOrdered
                      AddHandler o.ValueChanged, New ISheetOptionControl.ValueChangedEventHandler(AddressOf ValueChanged)
                      o.Font = Font
                      o.SheetOption = MySheetOptions.SheetOption(Row)
                      o.Top = CurrentTop
                      o.Left = pnlOptions.Padding.Left
                      o.Width = boxwidth
                      o.Visible = True
                      If pul Is Nothing Then
                          pnlOptions.Controls.Add(o)
                      Else
                          pul.Controls.Add(o)
                      End If
                      CurrentTop += o.Height

                  ' Unhandled option types are skipped silently, so they can appear in the manager
                  ' without any editor.
                  Case Else

              End Select
      Next

      ' Applies the layout held back since SuspendLayout, with all new controls in place.
      pnlOptions.ResumeLayout()

      ' These lines run only when the loop completes. An exception while building a control leaves
      ' the wait cursor, the loading label and the suspended layout as they were.
      Cursor = Cursors.Default
      Me.lblLoading.Hide()
  End Sub

  ''' <summary>
  ''' Rebuilds from the current manager without reassigning it, for example after UseNewColorControl
  ''' changes.
  ''' </summary>
  Public Sub RefreshDisplay()
    RefreshForm()
  End Sub

  ''' <summary>
  ''' Shared handler for every generated editor. It converts the control-level event into
  ''' OptionValueChanged carrying the edited SheetOption.
  ''' </summary>
  Public Sub ValueChanged(ByVal sender As ISheetOptionControl)
    RaiseEvent OptionValueChanged(sender.SheetOption)
  End Sub


End Class
