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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(Global.TaskManager.Dialogs.b.Е(), GetType(Resources).Assembly)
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
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _Lib() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Д(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property AboutLogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Г(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actionscreate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.В(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property actionseditpage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Б(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property AdvancedMode() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.А(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CleanupTaskHistory() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Џ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CloseHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ў(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property closeNormal() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ќ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property comment_rss_info1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ћ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property copy_clipboard_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Њ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CopyTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Љ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property cstmList() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ј(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ї(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DeleteSheet312() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.І(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DeleteSheet3121() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ѕ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DeleteTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Є(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Delta() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ѓ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DeltaRed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ђ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DeltaRed12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ё(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property DocKIT_1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ώ(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property DocKIT() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ύ(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property XPlica() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ό(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Dockitlogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ϋ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DocLib() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ϊ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DownloadToExcel32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ω(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Dsearch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ψ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Dsymbol() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.χ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Dsymbol1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.φ(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property edgeRefresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.υ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Edit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.τ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property EditTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.σ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property EraseAll() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ς(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property File_Explorer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ρ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Features2007() As String
            Get
                Return ResourceManager.GetString(Global.TaskManager.Dialogs.b.π(), resourceCulture)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Features2010() As String
            Get
                Return ResourceManager.GetString(Global.TaskManager.Dialogs.b.ο(), resourceCulture)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Features2013() As String
            Get
                Return ResourceManager.GetString(Global.TaskManager.Dialogs.b.ξ(), resourceCulture)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Features2016() As String
            Get
                Return ResourceManager.GetString(Global.TaskManager.Dialogs.b.ν(), resourceCulture)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property File_Explorer1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.μ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_150112_640() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.λ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_yellow_explorer_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.κ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FSMetadataGenerator() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ι(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Go() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.θ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Image_2Untitled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.η(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Image_3Untitled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ζ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Image_4Untitled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ε(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Increment() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.δ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property info() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.γ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property information() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.β(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property information1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.α(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property information2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ΰ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ITAGNDA() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ί(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lib1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ή(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lib2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.έ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property LibImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ά(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property MoveFile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ϋ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property NewTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ϊ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property newtemplate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ω(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property newtemplate1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ψ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OneDrive2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Χ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OneDrive21() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Φ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PictureBox1_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Υ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PictureBox11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Τ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plain() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Σ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property recycle() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ρ(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Π(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RefreshSharp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ο(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ReimportTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ξ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property report() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Μ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property report_check() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Λ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Reschedule() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Κ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Retry() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ι(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Retry1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Θ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RetryRound() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Η(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Retrytext() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ζ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Retrytext1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ε(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Retrytext2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Δ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Retrytext3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Γ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Runner() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Β(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RunnerIncomplete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Α(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RunnerSuccess() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ΐ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RunnerWarning() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ώ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RunTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ύ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Sachedule() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ό(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property sche() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ί(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property schedule() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Ή(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property schedule2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.Έ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Schedule6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ah(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ScheduleTask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ag(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Settings() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.af(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SmallIncrement() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ae(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SPdocKit_96_BMP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ad(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SPdocKit_96_ICO() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.º(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SPdocKit_96_PNG() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ac(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SPImg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ab(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FSImg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.aa(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SplashLogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.z(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SPListM() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.µ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Task() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.y(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TaskHistory() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.x(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property TaskManager() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.w(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property template() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.v(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Template_Manager() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.u(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property template1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.t(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property Timetable() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.r(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Timetable1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.ª(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Untitled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.q(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property upgrade() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.p(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property upload() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.n(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property UrlListGenerator() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.m(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property WS_Green() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.l(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property WS_Yellow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.k(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.j(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property sitecollectionNew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.i(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        ''' Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property sharepointWeb() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.TaskManager.Dialogs.b.g(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
