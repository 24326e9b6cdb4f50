Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   The web application's own resource strings (My Project/Content.resx, embedded as
    '''   "My.Resources.Content.resources"): only the keys the code reads through My.Resources.Content.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Content

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        ''' <summary>
        '''   Returns the cached ResourceManager instance used by this module.
        ''' </summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.Content", GetType(Content).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        '''   Overrides the current thread's CurrentUICulture property for all resource lookups
        '''   through this module.
        ''' </summary>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to The maximum number of customers allowed for your account has been reached..
        ''' </summary>
        Friend ReadOnly Property CALError() As String
            Get
                Return ResourceManager.GetString("CALError", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to None.
        ''' </summary>
        Friend ReadOnly Property GN0000918() As String
            Get
                Return ResourceManager.GetString("GN0000918", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to No payment group matching %pgIds% exists under this reseller..
        ''' </summary>
        Friend ReadOnly Property noMatchingPGIdUnderReseller() As String
            Get
                Return ResourceManager.GetString("noMatchingPGIdUnderReseller", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to No matching subscription exists under this reseller..
        ''' </summary>
        Friend ReadOnly Property noMathingSubsExistsUnderReseller() As String
            Get
                Return ResourceManager.GetString("noMathingSubsExistsUnderReseller", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to Select Status.
        ''' </summary>
        Friend ReadOnly Property SelectStatus() As String
            Get
                Return ResourceManager.GetString("SelectStatus", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to Select Sub Reseller.
        ''' </summary>
        Friend ReadOnly Property SelectSubReseller() As String
            Get
                Return ResourceManager.GetString("SelectSubReseller", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to Select Reseller Type.
        ''' </summary>
        Friend ReadOnly Property String547() As String
            Get
                Return ResourceManager.GetString("String547", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to Search in Menu....
        ''' </summary>
        Friend ReadOnly Property StrSearchInMenu() As String
            Get
                Return ResourceManager.GetString("StrSearchInMenu", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
