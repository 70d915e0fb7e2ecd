Namespace My.Resources

    ' The toolbar images the designers read (blank placeholders in Resources.resx).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("MibeRex.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property Daily() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Daily", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property weekly() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("weekly", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Monthly() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Monthly", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PrepView() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PrepView", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DataEntry() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DataEntry", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FindNextAppointment() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FindNextAppointment", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Help() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Help", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Lookup() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lookup", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Organizer() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Organizer", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Proforma() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Proforma", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Exit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_Exit", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
