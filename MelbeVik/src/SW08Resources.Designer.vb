'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class SW08Resources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MelbeVik.SW08Resources", GetType(SW08Resources).Assembly)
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
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property arrow_flydown() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("arrow_flydown", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property arrow_flydown_gray() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("arrow_flydown_gray", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_arrow() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_arrow", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_arrow_gray() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_arrow_gray", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_hover_flyout() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_hover_flyout", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_hover_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_hover_left", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_hover_middle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_hover_middle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_hover_right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_hover_right", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_normal_flyout() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_normal_flyout", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_normal_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_normal_left", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_normal_middle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_normal_middle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_sel_flyout() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_sel_flyout", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_sel_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_sel_left", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_sel_middle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_sel_middle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_sel_right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_sel_right", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_selhover_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_selhover_left", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_selhover_middle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_selhover_middle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property button_selhover_right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("button_selhover_right", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_hover_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_hover_left", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_hover_lowleft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_hover_lowleft", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_hover_lowmiddle_flyout() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_hover_lowmiddle_flyout", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_hover_lowright() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_hover_lowright", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_hover_middle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_hover_middle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_hover_right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_hover_right", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_hover_topleft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_hover_topleft", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_hover_topmiddle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_hover_topmiddle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_hover_topright() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_hover_topright", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_normal_lowleft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_normal_lowleft", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_normal_lowmiddle_arrow() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_normal_lowmiddle_arrow", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_normal_lowmiddle_flyout() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_normal_lowmiddle_flyout", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_normal_lowright() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_normal_lowright", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_normal_topleft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_normal_topleft", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_normal_topmiddle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_normal_topmiddle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_normal_topright() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_normal_topright", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_left", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_lowleft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_lowleft", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_lowmiddle_arrow() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_lowmiddle_arrow", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_lowmiddle_flyout() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_lowmiddle_flyout", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_lowright() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_lowright", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_middle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_middle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_right", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_topleft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_topleft", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_topmiddle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_topmiddle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_sel_topright() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_sel_topright", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_left", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_lowleft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_lowleft", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_lowmid() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_lowmid", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_lowmiddle_arrow() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_lowmiddle_arrow", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_lowmiddle_flyout() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_lowmiddle_flyout", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_lowright() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_lowright", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_middle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_middle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_right", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_topleft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_topleft", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_topmiddle() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_topmiddle", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property buttonlarge_selhover_topright() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonlarge_selhover_topright", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property caption_mid() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("caption_mid", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property caption_mid_inactive() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("caption_mid_inactive", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property close_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("close_hover", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property close_normal() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("close_normal", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property close_select() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("close_select", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdmgr_vert_mid() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdmgr_vert_mid", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property cmdmgr_vert_mid_small() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdmgr_vert_mid_small", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property help_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("help_hover", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property help_normal() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("help_normal", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property help_select() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("help_select", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property logo_mid() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("logo_mid", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property logo_mid_inactive() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("logo_mid_inactive", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property maximise_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("maximise_hover", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property maximise_normal() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("maximise_normal", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property maximise_select() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("maximise_select", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property menu_pinned() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("menu_pinned", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property menu_pinned_inactive() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("menu_pinned_inactive", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property menu_shadow() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("menu_shadow", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property minimise_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("minimise_hover", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property minimise_normal() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("minimise_normal", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property minimise_select() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("minimise_select", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property restore_hover() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("restore_hover", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property restore_normal() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("restore_normal", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    Friend Shared ReadOnly Property restore_select() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("restore_select", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property
End Class
