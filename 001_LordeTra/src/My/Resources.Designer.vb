Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's own resource texts (My\Resources.resx): the about box's lines and the size
    ''' formats of the file list. Texts that are not part of this source stay empty.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("LordeTra.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AboutBox_text_version() As String
            Get
                Return ResourceManager.GetString("AboutBox_text_version", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AboutBox_text_registered_to1() As String
            Get
                Return ResourceManager.GetString("AboutBox_text_registered_to1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AboutBox_text_registered_to2() As String
            Get
                Return ResourceManager.GetString("AboutBox_text_registered_to2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AboutBox_text_registered_to3() As String
            Get
                Return ResourceManager.GetString("AboutBox_text_registered_to3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AboutBox_text_registered_to4() As String
            Get
                Return ResourceManager.GetString("AboutBox_text_registered_to4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AboutBox_text_registered_to5() As String
            Get
                Return ResourceManager.GetString("AboutBox_text_registered_to5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GradientDropDownTitleText_() As String
            Get
                Return ResourceManager.GetString("GradientDropDownTitleText_", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Language_AboutBox_Title1() As String
            Get
                Return ResourceManager.GetString("Language_AboutBox_Title1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property n_Code() As String
            Get
                Return ResourceManager.GetString("n_Code", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property k_Code() As String
            Get
                Return ResourceManager.GetString("k_Code", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property m_Code() As String
            Get
                Return ResourceManager.GetString("m_Code", resourceCulture)
            End Get
        End Property

    End Module

End Namespace
