' Strongly typed access to the ElementListStrings strings of the add-in (the resx beside this file holds them).
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module ElementListStrings

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.ElementListStrings", GetType(ElementListStrings).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property elementlistname_1657() As String
            Get
                Return ResourceManager.GetString("elementlistname_1657", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1666() As String
            Get
                Return ResourceManager.GetString("elementlistname_1666", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1685() As String
            Get
                Return ResourceManager.GetString("elementlistname_1685", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1685_currentview() As String
            Get
                Return ResourceManager.GetString("elementlistname_1685_currentview", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1686() As String
            Get
                Return ResourceManager.GetString("elementlistname_1686", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1686_currentview() As String
            Get
                Return ResourceManager.GetString("elementlistname_1686_currentview", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1725() As String
            Get
                Return ResourceManager.GetString("elementlistname_1725", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1727() As String
            Get
                Return ResourceManager.GetString("elementlistname_1727", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1730() As String
            Get
                Return ResourceManager.GetString("elementlistname_1730", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1731() As String
            Get
                Return ResourceManager.GetString("elementlistname_1731", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1733() As String
            Get
                Return ResourceManager.GetString("elementlistname_1733", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1743() As String
            Get
                Return ResourceManager.GetString("elementlistname_1743", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1750() As String
            Get
                Return ResourceManager.GetString("elementlistname_1750", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1765() As String
            Get
                Return ResourceManager.GetString("elementlistname_1765", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1773() As String
            Get
                Return ResourceManager.GetString("elementlistname_1773", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1800() As String
            Get
                Return ResourceManager.GetString("elementlistname_1800", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1847() As String
            Get
                Return ResourceManager.GetString("elementlistname_1847", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1852() As String
            Get
                Return ResourceManager.GetString("elementlistname_1852", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1853() As String
            Get
                Return ResourceManager.GetString("elementlistname_1853", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1866() As String
            Get
                Return ResourceManager.GetString("elementlistname_1866", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1904() As String
            Get
                Return ResourceManager.GetString("elementlistname_1904", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1904_currentview() As String
            Get
                Return ResourceManager.GetString("elementlistname_1904_currentview", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property elementlistname_1916() As String
            Get
                Return ResourceManager.GetString("elementlistname_1916", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
