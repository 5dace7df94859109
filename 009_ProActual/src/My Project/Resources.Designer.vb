Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ProActual.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property str101() As String
            Get
                Return ResourceManager.GetString("str101", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str102() As String
            Get
                Return ResourceManager.GetString("str102", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str103() As String
            Get
                Return ResourceManager.GetString("str103", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str104() As String
            Get
                Return ResourceManager.GetString("str104", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str105() As String
            Get
                Return ResourceManager.GetString("str105", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str106() As String
            Get
                Return ResourceManager.GetString("str106", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str107() As String
            Get
                Return ResourceManager.GetString("str107", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str108() As String
            Get
                Return ResourceManager.GetString("str108", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str109() As String
            Get
                Return ResourceManager.GetString("str109", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str110() As String
            Get
                Return ResourceManager.GetString("str110", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str111() As String
            Get
                Return ResourceManager.GetString("str111", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str112() As String
            Get
                Return ResourceManager.GetString("str112", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str113() As String
            Get
                Return ResourceManager.GetString("str113", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str114() As String
            Get
                Return ResourceManager.GetString("str114", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str115() As String
            Get
                Return ResourceManager.GetString("str115", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str117() As String
            Get
                Return ResourceManager.GetString("str117", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str118() As String
            Get
                Return ResourceManager.GetString("str118", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str119() As String
            Get
                Return ResourceManager.GetString("str119", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str120() As String
            Get
                Return ResourceManager.GetString("str120", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str121() As String
            Get
                Return ResourceManager.GetString("str121", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str122() As String
            Get
                Return ResourceManager.GetString("str122", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str123() As String
            Get
                Return ResourceManager.GetString("str123", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str124() As String
            Get
                Return ResourceManager.GetString("str124", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str125() As String
            Get
                Return ResourceManager.GetString("str125", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str126() As String
            Get
                Return ResourceManager.GetString("str126", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str127() As String
            Get
                Return ResourceManager.GetString("str127", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str128() As String
            Get
                Return ResourceManager.GetString("str128", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str131() As String
            Get
                Return ResourceManager.GetString("str131", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str132() As String
            Get
                Return ResourceManager.GetString("str132", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str133() As String
            Get
                Return ResourceManager.GetString("str133", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str134() As String
            Get
                Return ResourceManager.GetString("str134", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str135() As String
            Get
                Return ResourceManager.GetString("str135", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str136() As String
            Get
                Return ResourceManager.GetString("str136", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str138() As String
            Get
                Return ResourceManager.GetString("str138", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str139() As String
            Get
                Return ResourceManager.GetString("str139", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str140() As String
            Get
                Return ResourceManager.GetString("str140", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str141() As String
            Get
                Return ResourceManager.GetString("str141", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str142() As String
            Get
                Return ResourceManager.GetString("str142", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str143() As String
            Get
                Return ResourceManager.GetString("str143", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str144() As String
            Get
                Return ResourceManager.GetString("str144", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str159() As String
            Get
                Return ResourceManager.GetString("str159", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str160() As String
            Get
                Return ResourceManager.GetString("str160", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str161() As String
            Get
                Return ResourceManager.GetString("str161", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str164() As String
            Get
                Return ResourceManager.GetString("str164", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str165() As String
            Get
                Return ResourceManager.GetString("str165", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str166() As String
            Get
                Return ResourceManager.GetString("str166", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str171() As String
            Get
                Return ResourceManager.GetString("str171", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str172() As String
            Get
                Return ResourceManager.GetString("str172", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str501() As String
            Get
                Return ResourceManager.GetString("str501", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str502() As String
            Get
                Return ResourceManager.GetString("str502", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str503() As String
            Get
                Return ResourceManager.GetString("str503", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str504() As String
            Get
                Return ResourceManager.GetString("str504", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str505() As String
            Get
                Return ResourceManager.GetString("str505", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str506() As String
            Get
                Return ResourceManager.GetString("str506", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str507() As String
            Get
                Return ResourceManager.GetString("str507", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str508() As String
            Get
                Return ResourceManager.GetString("str508", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str509() As String
            Get
                Return ResourceManager.GetString("str509", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str510() As String
            Get
                Return ResourceManager.GetString("str510", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str511() As String
            Get
                Return ResourceManager.GetString("str511", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str512() As String
            Get
                Return ResourceManager.GetString("str512", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str513() As String
            Get
                Return ResourceManager.GetString("str513", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str514() As String
            Get
                Return ResourceManager.GetString("str514", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str515() As String
            Get
                Return ResourceManager.GetString("str515", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str516() As String
            Get
                Return ResourceManager.GetString("str516", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str517() As String
            Get
                Return ResourceManager.GetString("str517", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str518() As String
            Get
                Return ResourceManager.GetString("str518", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str519() As String
            Get
                Return ResourceManager.GetString("str519", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str520() As String
            Get
                Return ResourceManager.GetString("str520", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str1001() As String
            Get
                Return ResourceManager.GetString("str1001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str1002() As String
            Get
                Return ResourceManager.GetString("str1002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str1003() As String
            Get
                Return ResourceManager.GetString("str1003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str1004() As String
            Get
                Return ResourceManager.GetString("str1004", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str1005() As String
            Get
                Return ResourceManager.GetString("str1005", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str1006() As String
            Get
                Return ResourceManager.GetString("str1006", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
