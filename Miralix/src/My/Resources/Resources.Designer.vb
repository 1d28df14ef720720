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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Miralix.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property _01_left() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_01_left", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _02_right() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_02_right", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _03_up() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_03_up", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _04_down() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_04_down", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1536shadow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1536shadow", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_drop() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_drop", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_ever() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_16_ever", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bg", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cali_bg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cali_bg", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cali_num1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cali_num1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cali_num2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cali_num2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel_bt() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel_bt", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel_bt_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel_bt_click", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel_bt_over() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel_bt_over", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CircleClockwise() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleClockwise", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CircleCounterClockwise() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CircleCounterClockwise", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_11", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_12", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_5", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_6", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_7", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_8", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property collection_9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collection_9", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property color() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("color", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CrossDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CrossDown", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CrossLeft() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CrossLeft", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CrossRight() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CrossRight", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CrossUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CrossUp", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DoubleCircleClockwise() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DoubleCircleClockwise", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DoubleCircleCounterClockwise() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DoubleCircleCounterClockwise", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DoubleClick() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DoubleClick", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DoubleCrossDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DoubleCrossDown", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DoubleCrossLeft() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DoubleCrossLeft", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DoubleCrossRight() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DoubleCrossRight", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DoubleCrossUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DoubleCrossUp", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property dropbox() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dropbox", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property e_l() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("e_l", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property e_p() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("e_p", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property eq_connected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eq_connected", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property eq_disconnected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eq_disconnected", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property eq_m_connected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eq_m_connected", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property eq_m_disconnected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eq_m_disconnected", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property eq_pointer_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eq_pointer_01", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property eq_pointer_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eq_pointer_02", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property eq_pointer_guide() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("eq_pointer_guide", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property evernote70() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("evernote70", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property exit_btn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("exit_btn", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property exit_btn_on() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("exit_btn_on", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property failure() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("failure", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property fileList() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("fileList", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Help_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property in_box() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("in_box", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property inbox() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("inbox", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LeftRight() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LeftRight", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LineEraser() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LineEraser", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property loading1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("loading1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LongClick() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LongClick", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property nb_30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("nb_30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property next_btn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("next_btn", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property next_btn_over() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("next_btn_over", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property note_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("note_icon", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ok_bt() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ok_bt", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ok_bt_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ok_bt_click", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ok_bt_over() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ok_bt_over", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property onenote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("onenote", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Onenote_Fulllogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Onenote_Fulllogo", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property onenote_loading() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("onenote_loading", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property onenote_over() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("onenote_over", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Onenote_smalllogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Onenote_smalllogo", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pensleep() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pensleep", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property prev_btn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("prev_btn", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property prev_btn_over() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("prev_btn_over", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RightLeft() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RightLeft", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property s_collection() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s_collection", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property s_pages() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s_pages", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property s_tags() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("s_tags", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property s64() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("s64", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ScrollDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollDown", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ScrollUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollUp", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property shdw() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("shdw", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sm_bottom_btn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sm_bottom_btn", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sm_bottom_btn_off() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sm_bottom_btn_off", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sm_btn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sm_btn", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sm_btn_off() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sm_btn_off", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sm_cali01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sm_cali01", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sm_cali02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sm_cali02", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sm_cali03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sm_cali03", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sm_top_btn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sm_top_btn", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sm_top_btn_off() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sm_top_btn_off", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property smartmarker() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("smartmarker", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property smartpen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("smartpen", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sp_cali() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sp_cali", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property st_log_pic() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("st_log_pic", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TrippleClick() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TrippleClick", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property wifi_disconnect() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wifi_disconnect", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ZigZag() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZigZag", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 돋보기_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("돋보기_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
