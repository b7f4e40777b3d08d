Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
  '''  A strongly-typed resource class, for looking up localized strings, etc.
  '''</summary>
  <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
   Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
   Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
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
          Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GCA5.Resources", GetType(Resources).Assembly)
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
    Friend ReadOnly Property alpha_12_indicate_right_gray() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_12_indicate_right_gray", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_alts() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_alts", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_blank() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_blank", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_books() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_books", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_box_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_box_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_bundle() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_bundle", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_calendar_add() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_calendar_add", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_calendar_delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_calendar_delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_calendar_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_calendar_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_checkbox_clear() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_checkbox_clear", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_checkbox_ticked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_checkbox_ticked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_checkround_clear() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_checkround_clear", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_checkround_ticked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_checkround_ticked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_copy() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_copy", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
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
    Friend ReadOnly Property alpha_16_cross_disabled() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_cross_disabled", resourceCulture)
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
    Friend ReadOnly Property alpha_16_delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_die_one() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_die_one", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_document_green() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_document_green", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_document_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_document_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_document_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_document_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_edit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_edit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_error() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_error", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_exit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_exit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_filter() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_filter", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_flag_green() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_flag_green", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_flag_green_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_flag_green_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_flag_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_flag_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_gear() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_gear", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_gurps_book() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_gurps_book", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_help() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_help", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_indicate_dropdown() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_indicate_dropdown", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_indicate_dropdown2() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_indicate_dropdown2", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_indicate_dropdown3() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_indicate_dropdown3", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_indicate_sort_down_gray() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_indicate_sort_down_gray", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_indicate_sort_down_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_indicate_sort_down_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_indicate_sort_down_yellow() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_indicate_sort_down_yellow", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_indicate_sort_up_gray() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_indicate_sort_up_gray", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_indicate_sort_up_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_indicate_sort_up_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_indicate_sort_up_yellow() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_indicate_sort_up_yellow", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_information() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_information", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_insert() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_insert", resourceCulture)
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
    Friend ReadOnly Property alpha_16_layers_ticked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_layers_ticked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_left() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_left", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_minus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_minus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_parent_closed() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_parent_closed", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_parent_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_parent_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_photo() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_photo", resourceCulture)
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
    Friend ReadOnly Property alpha_16_pin_blue() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_pin_blue", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_pin_green() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_pin_green", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_pin_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_pin_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_plus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_plus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_right() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_right", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_save() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_save", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_shared_mods() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_shared_mods", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_shield() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_shield", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_tag_add() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_tag_add", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_tag_delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_tag_delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_tick() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_tick", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_tip() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_tip", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_tools() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_tools", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_tree_collapse() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_tree_collapse", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_tree_expand() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_tree_expand", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_user_blue() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_user_blue", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_user_book() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_user_book", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_user_green() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_user_green", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_user_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_user_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_warning() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_warning", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_watch() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_watch", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_16_window() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_16_window", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_1x16_blank() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_1x16_blank", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_blank() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_blank", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_books() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_books", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_books_resync() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_books_resync", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_box_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_box_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_calendar() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_calendar", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_checkbox_clear() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_checkbox_clear", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_checkbox_ticked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_checkbox_ticked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_checkround_clear() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_checkround_clear", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_checkround_ticked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_checkround_ticked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_close() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_close", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_close_all() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_close_all", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_contact() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_contact", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_copy() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_copy", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_cross() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_cross", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_cross_disabled() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_cross_disabled", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_cut() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_cut", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_deflect() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_deflect", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_design() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_design", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_document_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_document_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_drag_cursor() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_drag_cursor", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_edit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_edit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_error() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_error", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_event_view() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_event_view", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_exit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_exit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_export() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_export", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_export_acrobat() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_export_acrobat", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_export_disabled() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_export_disabled", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_favorites() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_favorites", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_favorites_gray() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_favorites_gray", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_filter() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_filter", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_flow_left_to_right_breaks() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_flow_left_to_right_breaks", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_flow_left_to_right_breaks_disabled() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_flow_left_to_right_breaks_disabled", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_flow_left_to_right_nowrap() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_flow_left_to_right_nowrap", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_flow_top_to_bottom_breaks() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_flow_top_to_bottom_breaks", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_flow_top_to_bottom_nowrap() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_flow_top_to_bottom_nowrap", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_globe() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_globe", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_go() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_go", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_gurps_book() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_gurps_book", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_import_text() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_import_text", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_indicate_right_gray() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_indicate_right_gray", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_information() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_information", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_layer_flexible() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_layer_flexible", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_layer_rigid() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_layer_rigid", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_layers() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_layers", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_left() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_left", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_minus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_minus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_multiplicity() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_multiplicity", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_note_edit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_note_edit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_notes_show_all() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_notes_show_all", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_page_borders() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_page_borders", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_paste() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_paste", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_photo() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_photo", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_physical() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_physical", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_picture() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_picture", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_pin_blue() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_pin_blue", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_pin_disabled() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_pin_disabled", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_pin_green() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_pin_green", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_pin_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_pin_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_plugin() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_plugin", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_plugin_disabled() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_plugin_disabled", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_plus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_plus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_preview() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_preview", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_print() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_print", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_print_disabled() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_print_disabled", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_print_options() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_print_options", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_print_options_page() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_print_options_page", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_recycle_bin() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_recycle_bin", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_recycle_bin_full() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_recycle_bin_full", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_recycle_bin_full2() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_recycle_bin_full2", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_right() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_right", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_same_height() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_same_height", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_same_width() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_same_width", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_save() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_save", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_save_all() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_save_all", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_search() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_search", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_shield() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_shield", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_spot_color() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_spot_color", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_stop() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_stop", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_sum() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_sum", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_synchronise() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_synchronise", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_tick() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_tick", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_tools() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_tools", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_touch() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_touch", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_user_blue() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_user_blue", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_user_book() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_user_book", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_user_books() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_user_books", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_user_folder() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_user_folder", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_user_green() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_user_green", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_user_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_user_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_users_2() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_users_2", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_view_fit_window() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_view_fit_window", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_view_two_pages() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_view_two_pages", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_warning() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_warning", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_window_options() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_window_options", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_zoom() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_zoom", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_zoom_in() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_zoom_in", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_24_zoom_out() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_24_zoom_out", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_blank() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_blank", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_books() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_books", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_books_resync() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_books_resync", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_box_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_box_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_calendar() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_calendar", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_checkbox_clear() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_checkbox_clear", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_checkbox_ticked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_checkbox_ticked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_checkround_clear() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_checkround_clear", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_checkround_ticked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_checkround_ticked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_close() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_close", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_close_all() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_close_all", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_contact() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_contact", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_copy() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_copy", resourceCulture)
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
    Friend ReadOnly Property alpha_48_cut() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_cut", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_deflect() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_deflect", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_design() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_design", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_document_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_document_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_drag_cursor() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_drag_cursor", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_edit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_edit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_event_view() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_event_view", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_exit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_exit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_export() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_export", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_favorites() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_favorites", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_favorites_gray() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_favorites_gray", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_globe() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_globe", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_go() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_go", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_minus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_minus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_multiplicity() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_multiplicity", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_note_edit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_note_edit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_notes_show_all() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_notes_show_all", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_page_borders() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_page_borders", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_paste() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_paste", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_photo() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_photo", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_physical() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_physical", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_picture() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_picture", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_plugin() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_plugin", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_plus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_plus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_preview() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_preview", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_print() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_print", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_print_options() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_print_options", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_print_options_page() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_print_options_page", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_recycle_bin() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_recycle_bin", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_recycle_bin_full() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_recycle_bin_full", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_recycle_bin_full2() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_recycle_bin_full2", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_same_height() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_same_height", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_same_width() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_same_width", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_save() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_save", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_save_all() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_save_all", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_search() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_search", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_shield() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_shield", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_spot_color() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_spot_color", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_stop() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_stop", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_sum() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_sum", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_synchronise() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_synchronise", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_tick() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_tick", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_tools() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_tools", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_touch() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_touch", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_user_books() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_user_books", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_user_folder() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_user_folder", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_users_2() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_users_2", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_window_options() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_window_options", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_zoom() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_zoom", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_zoom_in() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_zoom_in", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property alpha_48_zoom_out() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("alpha_48_zoom_out", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_checkbox_checked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_checkbox_checked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_checkbox_empty() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_checkbox_empty", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_down() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_down", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_indicate_down() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_indicate_down", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_indicate_down2() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_indicate_down2", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_indicate_down3() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_indicate_down3", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_indicate_up() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_indicate_up", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_indicate_up2() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_indicate_up2", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_indicate_up3() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_indicate_up3", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_paintbox() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_paintbox", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property button_16_up() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("button_16_up", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property Card_Add() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("Card_Add", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property Card_Delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("Card_Delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized string.
    '''</summary>
    Friend ReadOnly Property CheckForUpdatesDefaultPeriod() As String
      Get
        Return ResourceManager.GetString("CheckForUpdatesDefaultPeriod", resourceCulture)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized string.
    '''</summary>
    Friend ReadOnly Property CheckForUpdatesDialogTitle() As String
      Get
        Return ResourceManager.GetString("CheckForUpdatesDialogTitle", resourceCulture)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized string.
    '''</summary>
    Friend ReadOnly Property CheckForUpdatesQuestion() As String
      Get
        Return ResourceManager.GetString("CheckForUpdatesQuestion", resourceCulture)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property Document_Add() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("Document_Add", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property Document_Delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("Document_Delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon.
    '''</summary>
    Friend ReadOnly Property gca_5_multi_icons() As System.Drawing.Icon
      Get
        Dim obj As Object = ResourceManager.GetObject("gca_5_multi_icons", resourceCulture)
        Return CType(obj, System.Drawing.Icon)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property gca_g_icon_image_16x16() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("gca_g_icon_image_16x16", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property gca_g_icon_image_32x32() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("gca_g_icon_image_32x32", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized string.
    '''</summary>
    Friend ReadOnly Property gca5_credits() As String
      Get
        Return ResourceManager.GetString("gca5_credits", resourceCulture)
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
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_c() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_c", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_c_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_c_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_d() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_d", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_d_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_d_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_decrement() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_decrement", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_decrement_blue() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_decrement_blue", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_decrement_green() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_decrement_green", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_decrement_green_inverted() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_decrement_green_inverted", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_gear() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_gear", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_increment() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_increment", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_increment_blue() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_increment_blue", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_increment_green() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_increment_green", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_increment_green_inverted() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_increment_green_inverted", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_link() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_link", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_link_break() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_link_break", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_lock() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_lock", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_minus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_minus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_minus_button() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_minus_button", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_minus_button_down() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_minus_button_down", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_p() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_p", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_p_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_p_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_pc() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_pc", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_pc_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_pc_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_pd() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_pd", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_pd_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_pd_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_pin() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_pin", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_plus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_plus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_plus_button() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_plus_button", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_plus_button_down() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_plus_button_down", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_stop() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_stop", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_stop_disabled() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_stop_disabled", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_stop1() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_stop1", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_c() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_c", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_c_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_c_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_d() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_d", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_d_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_d_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_p() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_p", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_p_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_p_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_pc() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_pc", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_pc_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_pc_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_pd() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_pd", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_taboo_pd_bw() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_taboo_pd_bw", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_wand() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_wand", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16_wrench() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16_wrench", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16a_error() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16a_error", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_16a_gear() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_16a_gear", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_delete_hi() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_delete_hi", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_delete_hi_pressed() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_delete_hi_pressed", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_edit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_edit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_edit_hi() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_edit_hi", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_edit_hi_pressed() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_edit_hi_pressed", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_minus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_minus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_minus_hi() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_minus_hi", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_minus_hi_pressed() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_minus_hi_pressed", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_plus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_plus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_plus_hi() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_plus_hi", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property list_btn_16_plus_hi_pressed() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("list_btn_16_plus_hi_pressed", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized string.
    '''</summary>
    Friend ReadOnly Property LoadTempFiles() As String
      Get
        Return ResourceManager.GetString("LoadTempFiles", resourceCulture)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property megahex() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("megahex", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property megahex_16_back() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("megahex_16_back", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property megahex_16_leftarc() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("megahex_16_leftarc", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property megahex_16_none() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("megahex_16_none", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property megahex_16_rightarc() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("megahex_16_rightarc", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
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

    '''<summary>
    '''  Looks up a localized string.
    '''</summary>
    Friend ReadOnly Property NewbieWecomeBoxText() As String
      Get
        Return ResourceManager.GetString("NewbieWecomeBoxText", resourceCulture)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property Note_Add() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("Note_Add", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property Note_Book_Add() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("Note_Book_Add", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property Note_Book_Delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("Note_Book_Delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property Note_Delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("Note_Delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized string.
    '''</summary>
    Friend ReadOnly Property ShortCopyrightMessage() As String
      Get
        Return ResourceManager.GetString("ShortCopyrightMessage", resourceCulture)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_16_orange() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_16_orange", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_16_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_16_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_16_yellow() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_16_yellow", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_24_blue() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_24_blue", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_24_cyan() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_24_cyan", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_24_green() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_24_green", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_24_lime() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_24_lime", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_24_magenta() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_24_magenta", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_24_pink() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_24_pink", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_24_red() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_24_red", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property swatch_24_yellow() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("swatch_24_yellow", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized string.
    '''</summary>
    Friend ReadOnly Property TLChangedDialogNotice() As String
      Get
        Return ResourceManager.GetString("TLChangedDialogNotice", resourceCulture)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_box_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_box_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_calendar() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_calendar", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_checked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_checked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_close() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_close", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_copy() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_copy", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_design() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_design", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_edit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_edit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_editnote() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_editnote", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_find() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_find", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_globe() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_globe", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_highlight() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_highlight", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_idcard() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_idcard", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_image() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_image", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_information() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_information", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_message() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_message", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_minus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_minus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_options() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_options", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_paste() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_paste", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_plus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_plus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_preview() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_preview", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_print() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_print", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_properties() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_properties", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_recyclebin() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_recyclebin", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_save() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_save", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_save_all() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_save_all", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_save_as() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_save_as", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_shield() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_shield", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_sum() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_sum", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_synchronise() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_synchronise", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_toolbox() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_toolbox", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_tools() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_tools", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_user() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_user", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_users() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_users", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_warning() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_warning", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_wastebin() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_wastebin", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_zoom_in() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_zoom_in", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16_zoom_out() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16_zoom_out", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16a_calendar() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16a_calendar", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16a_rename() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16a_rename", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_16a_shield() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_16a_shield", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_box_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_box_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_calendar() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_calendar", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_checked() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_checked", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_close() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_close", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_copy() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_copy", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_delete() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_delete", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_design() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_design", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_down() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_down", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_edit() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_edit", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_editnote() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_editnote", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_export_settings() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_export_settings", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_export_text() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_export_text", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_find() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_find", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_globe() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_globe", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_go() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_go", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_highlight() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_highlight", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_idcard() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_idcard", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_image() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_image", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_import_settings() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_import_settings", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_import_text() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_import_text", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_information() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_information", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_library() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_library", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_message() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_message", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_minus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_minus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_open() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_open", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_options() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_options", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_page_setup() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_page_setup", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_paste() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_paste", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_plus() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_plus", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_preview() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_preview", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_print() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_print", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_properties() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_properties", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_recyclebin() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_recyclebin", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_rename() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_rename", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_save() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_save", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_save_all() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_save_all", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_save_as() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_save_as", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_search() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_search", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_shield() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_shield", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_stop() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_stop", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_sum() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_sum", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_synchronise() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_synchronise", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_toolbox() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_toolbox", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_tools() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_tools", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_up() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_up", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_user() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_user", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_users() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_users", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_warning() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_warning", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_wastebin() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_wastebin", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_zoom_in() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_zoom_in", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_zoom_out() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_zoom_out", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_zoom_window() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_zoom_window", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24_zoom_window_opaque() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24_zoom_window_opaque", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_bold() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_bold", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_calendar() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_calendar", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_document_add() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_document_add", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_document_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_document_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_document_remove() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_document_remove", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_folder_list() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_folder_list", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_font() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_font", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_group() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_group", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_italic() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_italic", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_new() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_new", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_parent_add() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_parent_add", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_parent_remove() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_parent_remove", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_rename() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_rename", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_research() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_research", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_strikeout() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_strikeout", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_thumbnails() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_thumbnails", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_underline() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_underline", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_ungroup() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_ungroup", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_user_books() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_user_books", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_view_one_page() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_view_one_page", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property toolbit_24a_view_page_width() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("toolbit_24a_view_page_width", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property view_details() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("view_details", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property view_list() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("view_list", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend ReadOnly Property view_small_icons() As System.Drawing.Bitmap
      Get
        Dim obj As Object = ResourceManager.GetObject("view_small_icons", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
      End Get
    End Property

  End Module

End Namespace
