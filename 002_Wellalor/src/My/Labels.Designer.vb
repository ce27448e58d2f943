' Strongly typed access to the Labels strings of the add-in (the resx beside this file holds them).
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Labels

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.Labels", GetType(Labels).Assembly)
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

        Friend ReadOnly Property CaptionElementId() As String
            Get
                Return ResourceManager.GetString("CaptionElementId", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CaptionUniqueId() As String
            Get
                Return ResourceManager.GetString("CaptionUniqueId", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Category() As String
            Get
                Return ResourceManager.GetString("Category", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Correct() As String
            Get
                Return ResourceManager.GetString("Correct", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Count() As String
            Get
                Return ResourceManager.GetString("Count", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CountRevitelements() As String
            Get
                Return ResourceManager.GetString("CountRevitelements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ElementsOfWorksets() As String
            Get
                Return ResourceManager.GetString("ElementsOfWorksets", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Filtering() As String
            Get
                Return ResourceManager.GetString("Filtering", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Font() As String
            Get
                Return ResourceManager.GetString("Font", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ModelBasedElements() As String
            Get
                Return ResourceManager.GetString("ModelBasedElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberOfElements() As String
            Get
                Return ResourceManager.GetString("NumberOfElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberOfInstances() As String
            Get
                Return ResourceManager.GetString("NumberOfInstances", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberOfRooms() As String
            Get
                Return ResourceManager.GetString("NumberOfRooms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberOfViews() As String
            Get
                Return ResourceManager.GetString("NumberOfViews", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumberOfWorksetElements() As String
            Get
                Return ResourceManager.GetString("NumberOfWorksetElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PlacedOnSheet() As String
            Get
                Return ResourceManager.GetString("PlacedOnSheet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RoomIsPlaced() As String
            Get
                Return ResourceManager.GetString("RoomIsPlaced", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TotalElements() As String
            Get
                Return ResourceManager.GetString("TotalElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TotalRooms() As String
            Get
                Return ResourceManager.GetString("TotalRooms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TotalViews() As String
            Get
                Return ResourceManager.GetString("TotalViews", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TotalWorksetElements() As String
            Get
                Return ResourceManager.GetString("TotalWorksetElements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TypeName() As String
            Get
                Return ResourceManager.GetString("TypeName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Workset() As String
            Get
                Return ResourceManager.GetString("Workset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Levels() As String
            Get
                Return ResourceManager.GetString("Levels", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Grids() As String
            Get
                Return ResourceManager.GetString("Grids", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LinePatterns() As String
            Get
                Return ResourceManager.GetString("LinePatterns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Parameters() As String
            Get
                Return ResourceManager.GetString("Parameters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Views() As String
            Get
                Return ResourceManager.GetString("Views", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Sheets() As String
            Get
                Return ResourceManager.GetString("Sheets", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Rooms() As String
            Get
                Return ResourceManager.GetString("Rooms", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
