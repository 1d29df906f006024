' WindowsApplication1.Settings1: the program's settings class (user scope). MainForm3 and the
' dialogs hand a panel's values to one another through it.
Imports System.Configuration

Namespace Global.WindowsApplication1

    Public NotInheritable Class Settings1
        Inherits ApplicationSettingsBase

        Private Shared ReadOnly _default As Settings1 = CType(ApplicationSettingsBase.Synchronized(New Settings1()), Settings1)

        Public Shared ReadOnly Property [Default]() As Settings1
            Get
                Return _default
            End Get
        End Property

        ''' <summary>Mono writes a value that was not set in this run as an empty one: every value is set before it writes.</summary>
        Public Overrides Sub Save()
            For Each setting As SettingsProperty In Properties
                Me(setting.Name) = Me(setting.Name)
            Next
            MyBase.Save()
        End Sub

        <UserScopedSetting(), DefaultSettingValue("False")>
        Public Property AllowWrite() As Boolean
            Get
                Return CType(Me("AllowWrite"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("AllowWrite") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property AnimationHeight() As Short
            Get
                Return CType(Me("AnimationHeight"), Short)
            End Get
            Set(ByVal value As Short)
                Me("AnimationHeight") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property AnimationWidth() As Short
            Get
                Return CType(Me("AnimationWidth"), Short)
            End Get
            Set(ByVal value As Short)
                Me("AnimationWidth") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property BorderX() As Short
            Get
                Return CType(Me("BorderX"), Short)
            End Get
            Set(ByVal value As Short)
                Me("BorderX") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property BorderY() As Short
            Get
                Return CType(Me("BorderY"), Short)
            End Get
            Set(ByVal value As Short)
                Me("BorderY") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property CARD() As String
            Get
                Return CType(Me("CARD"), String)
            End Get
            Set(ByVal value As String)
                Me("CARD") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property CodeCount() As Short
            Get
                Return CType(Me("CodeCount"), Short)
            End Get
            Set(ByVal value As Short)
                Me("CodeCount") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property FileName() As String
            Get
                Return CType(Me("FileName"), String)
            End Get
            Set(ByVal value As String)
                Me("FileName") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property Height() As Short
            Get
                Return CType(Me("Height"), Short)
            End Get
            Set(ByVal value As Short)
                Me("Height") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property HubModel() As String
            Get
                Return CType(Me("HubModel"), String)
            End Get
            Set(ByVal value As String)
                Me("HubModel") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property InfoText() As String
            Get
                Return CType(Me("InfoText"), String)
            End Get
            Set(ByVal value As String)
                Me("InfoText") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("False")>
        Public Property OpenEnded() As Boolean
            Get
                Return CType(Me("OpenEnded"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("OpenEnded") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property ProgramType() As Byte
            Get
                Return CType(Me("ProgramType"), Byte)
            End Get
            Set(ByVal value As Byte)
                Me("ProgramType") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("False")>
        Public Property ShowHints() As Boolean
            Get
                Return CType(Me("ShowHints"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ShowHints") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property Tolerance() As Single
            Get
                Return CType(Me("Tolerance"), Single)
            End Get
            Set(ByVal value As Single)
                Me("Tolerance") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("False")>
        Public Property UseSrgb() As Boolean
            Get
                Return CType(Me("UseSrgb"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UseSrgb") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property Width() As Short
            Get
                Return CType(Me("Width"), Short)
            End Get
            Set(ByVal value As Short)
                Me("Width") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property WorkFolder() As String
            Get
                Return CType(Me("WorkFolder"), String)
            End Get
            Set(ByVal value As String)
                Me("WorkFolder") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property backx() As Short
            Get
                Return CType(Me("backx"), Short)
            End Get
            Set(ByVal value As Short)
                Me("backx") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property backy() As Short
            Get
                Return CType(Me("backy"), Short)
            End Get
            Set(ByVal value As Short)
                Me("backy") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property cheed() As Short
            Get
                Return CType(Me("cheed"), Short)
            End Get
            Set(ByVal value As Short)
                Me("cheed") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("Red")>
        Public Property color1() As System.Drawing.Color
            Get
                Return CType(Me("color1"), System.Drawing.Color)
            End Get
            Set(ByVal value As System.Drawing.Color)
                Me("color1") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("Black")>
        Public Property color2() As System.Drawing.Color
            Get
                Return CType(Me("color2"), System.Drawing.Color)
            End Get
            Set(ByVal value As System.Drawing.Color)
                Me("color2") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property colort() As Short
            Get
                Return CType(Me("colort"), Short)
            End Get
            Set(ByVal value As Short)
                Me("colort") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("False")>
        Public Property datap() As Boolean
            Get
                Return CType(Me("datap"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("datap") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property fontef() As String
            Get
                Return CType(Me("fontef"), String)
            End Get
            Set(ByVal value As String)
                Me("fontef") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("False")>
        Public Property majaz() As Boolean
            Get
                Return CType(Me("majaz"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("majaz") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property majox() As Short
            Get
                Return CType(Me("majox"), Short)
            End Get
            Set(ByVal value As Short)
                Me("majox") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property majoy() As Short
            Get
                Return CType(Me("majoy"), Short)
            End Get
            Set(ByVal value As Short)
                Me("majoy") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property naheye() As Byte
            Get
                Return CType(Me("naheye"), Byte)
            End Get
            Set(ByVal value As Byte)
                Me("naheye") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property nameled() As String
            Get
                Return CType(Me("nameled"), String)
            End Get
            Set(ByVal value As String)
                Me("nameled") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("")>
        Public Property namfold() As String
            Get
                Return CType(Me("namfold"), String)
            End Get
            Set(ByVal value As String)
                Me("namfold") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("1")>
        Public Property panel() As String
            Get
                Return CType(Me("panel"), String)
            End Get
            Set(ByVal value As String)
                Me("panel") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")>
        Public Property speed() As Short
            Get
                Return CType(Me("speed"), Short)
            End Get
            Set(ByVal value As Short)
                Me("speed") = value
            End Set
        End Property

    End Class

End Namespace
