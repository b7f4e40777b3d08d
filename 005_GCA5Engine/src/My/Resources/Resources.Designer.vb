Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GCA5Engine.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property alpha_16_cross() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("alpha_16_cross", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property alpha_16_deflect() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("alpha_16_deflect", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property alpha_16_layers() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("alpha_16_layers", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property alpha_16_physical() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("alpha_16_physical", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property alpha_48_cross() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("alpha_48_cross", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property image_body_locations() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("image_body_locations", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property image_body_locations_small() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("image_body_locations_small", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Image_NotFound() As String
            Get
                Return ResourceManager.GetString("Image_NotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Image_NotLoaded() As String
            Get
                Return ResourceManager.GetString("Image_NotLoaded", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Image_SymbolReferenceBad() As String
            Get
                Return ResourceManager.GetString("Image_SymbolReferenceBad", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Image_SymbolReferenceNotFound() As String
            Get
                Return ResourceManager.GetString("Image_SymbolReferenceNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_CloneMod_NoSourceModGroup() As String
            Get
                Return ResourceManager.GetString("library_CloneMod_NoSourceModGroup", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_BadCommand() As String
            Get
                Return ResourceManager.GetString("library_Command_BadCommand", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_BadStructure() As String
            Get
                Return ResourceManager.GetString("library_Command_BadStructure", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_BadStructure_As() As String
            Get
                Return ResourceManager.GetString("library_Command_BadStructure_As", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_BadStructure_In() As String
            Get
                Return ResourceManager.GetString("library_Command_BadStructure_In", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_BadStructure_WithIn() As String
            Get
                Return ResourceManager.GetString("library_Command_BadStructure_WithIn", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_InvalidTraitTypeSpecified() As String
            Get
                Return ResourceManager.GetString("library_Command_InvalidTraitTypeSpecified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_NoSourceSpecified() As String
            Get
                Return ResourceManager.GetString("library_Command_NoSourceSpecified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_NoTargetModGroup() As String
            Get
                Return ResourceManager.GetString("library_Command_NoTargetModGroup", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_NoTargetSpecified() As String
            Get
                Return ResourceManager.GetString("library_Command_NoTargetSpecified", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_SourceNotFound() As String
            Get
                Return ResourceManager.GetString("library_Command_SourceNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_TargetNotFound() As String
            Get
                Return ResourceManager.GetString("library_Command_TargetNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_Command_UnknownCommand() As String
            Get
                Return ResourceManager.GetString("library_Command_UnknownCommand", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_loadBook_BadHeader() As String
            Get
                Return ResourceManager.GetString("library_loadBook_BadHeader", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property library_loadBook_MismatchedParens() As String
            Get
                Return ResourceManager.GetString("library_loadBook_MismatchedParens", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_all() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_all", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_front() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_front", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_leftarc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_leftarc", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_leftarc_back() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_leftarc_back", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_leftflank() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_leftflank", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_leftrightarc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_leftrightarc", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_none() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_none", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_rear() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_rear", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_rightarc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_rightarc", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_rightarc_back() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_rightarc_back", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property megahex_rightflank() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("megahex_rightflank", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
