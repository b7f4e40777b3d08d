#Region "Option statements"

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region "Imports statements"

Imports System.Drawing
Imports System.Windows.Forms

#End Region

''' -------------------------------------------------------------------------------------
''' Project	 : GCA5.Interfaces
''' Class    : ActivePluginControl
''' 
''' -------------------------------------------------------------------------------------
''' <summary>
''' Provides a reference to an ActivePluginControl.
''' Just a reference with no magic ;-)
''' </summary>
''' <remarks>
''' </remarks>
''' -------------------------------------------------------------------------------------
Public Class ActivePluginControl

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Reference to the Plugin that created the instance
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Property Plugin() As PluginReference
    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Reference to the actively running Control
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' ----------------------------------------------------------------------------
    Public Property Instance() As Control

    ''' -------------------------------------------------------------------------------------
    ''' <summary>
    ''' Name of the actively running Control. This name must be unique, it is used as identifier
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -------------------------------------------------------------------------------------
    Public Property ControlName() As String
    ''' -------------------------------------------------------------------------------------
    ''' <summary>
    ''' Key of the control in a collection
    ''' </summary>
    ''' <remarks>
    ''' This Name is lowercase
    ''' </remarks>
    ''' -------------------------------------------------------------------------------------
    Public ReadOnly Property CollectionKey() As String
        Get
            ' ControlName must be set first, or this throws a NullReferenceException. The key
            ' ignores case, so "MyPanel" and "mypanel" both give "mypanel" and collide in a
            ' collection. Control names must therefore be unique regardless of case. ToLower uses
            ' the current culture, so the same name can produce different keys under different
            ' cultures.
            Return Me.ControlName.ToLower
        End Get
    End Property
    ''' -------------------------------------------------------------------------------------
    ''' <summary>
    ''' Settings for the active control
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -------------------------------------------------------------------------------------
    Public Property Settings() As New ActiveControlPluginSettings

End Class
