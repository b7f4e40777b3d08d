''' <summary>
''' The RTF template that the program's info pane fills for one kind of trait. A template file
''' (viewinfo_template_*.rtf, beside the program) holds the full RTF header on its first line
''' (PreferredHeader); the other lines, less the closing "}", are the body (RTFText). The body uses
''' the [char], [lib], [size], [notempty] and [empty] commands; a body written with the block form
''' ([endchar], [endlib], [end]) is read in AlternateMode. A second file (the advantage-type part)
''' is added to the end of the body.
''' </summary>
Public Class ViewInfoTemplate

    Public Property PreferredHeader As String = "{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\froman\fcharset0 Times New Roman;}{\f1\fswiss\fcharset0 Arial;}}{\colortbl ;\red255\green0\blue0;\red0\green160\blue0;\red0\green0\blue255;\red192\green192\blue192;\red210\green0\blue210;\red0\green0\blue255;}\viewkind4\uc1\pard\f0\fs20 "
    Public Property RTFText As String = ""
    Public Property FileUsed As String = ""
    Public Property AlternateMode As Boolean = False
    ''' <summary>When set, the program reloads FileUsed each time the template is used.</summary>
    Public Property DebugMode As Boolean = False

    ''' <summary>
    ''' Reads FileName (a bare name is looked up in the program folder) and, if AddFileName is given,
    ''' adds that file's body. Returns False, leaving the template as it was, when FileName can't be read.
    ''' </summary>
    Public Function LoadFile(ByVal FileName As String, ByVal AddFileName As String) As Boolean
        Dim Header As String = "", Body As String = "", AddHeader As String = "", AddBody As String = ""
        If Not ReadTemplate(FileName, Header, Body) Then Return False
        If AddFileName <> "" AndAlso ReadTemplate(AddFileName, AddHeader, AddBody) Then Body &= vbCrLf & AddBody
        FileUsed = FileName
        PreferredHeader = Header
        RTFText = Body
        AlternateMode = Body.ToLower.Contains("[end")
        Return True
    End Function

    Private Shared Function ReadTemplate(ByVal FileName As String, ByRef Header As String, ByRef Body As String) As Boolean
        If Not IO.Path.IsPathRooted(FileName) Then FileName = modConstants.EngineConfig.BaseProgramFolder & FileName
        Dim Text As String
        Try
            Text = IO.File.ReadAllText(FileName, System.Text.Encoding.Default)
        Catch ex As Exception
            Notify("ViewInfoTemplate: unable to read '" & FileName & "': " & ex.Message, Priority.Warning)
            Return False
        End Try
        Dim i As Integer = Text.IndexOf(vbLf)
        If i < 0 Then i = Text.Length
        Header = Text.Substring(0, i).TrimEnd(vbCr(0))
        Body = Text.Substring(Math.Min(i + 1, Text.Length)).TrimEnd()
        If Body.EndsWith("}") Then Body = Body.Substring(0, Body.Length - 1).TrimEnd()
        Return True
    End Function

    Public Sub CopyTo(ByVal Target As ViewInfoTemplate)
        Target.PreferredHeader = PreferredHeader
        Target.RTFText = RTFText
        Target.FileUsed = FileUsed
        Target.AlternateMode = AlternateMode
        Target.DebugMode = DebugMode
    End Sub
End Class
