Namespace My.Resources

    '''<summary>
    '''  The dialogs' images (blank placeholders), looked up by name in Resources.resx.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Report.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FileSelectionBmp() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FileSelectionBmp", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PickEntityBmp() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PickEntityBmp", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PTrav_Paramètre() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PTrav_Paramètre", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
