Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("easyLAB1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property el_BG() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("el_BG"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property login_bg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("login_bg"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property el_splash() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("el_splash"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property galbetia_splash() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("galbetia_splash"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property licenseExpired() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("licenseExpired"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property licenseExpired_eng() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("licenseExpired_eng"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property licenseExpiredHari() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("licenseExpiredHari"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property licenceNotice() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("licenceNotice"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property licenceNotice_eng() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("licenceNotice_eng"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property licenceNoticeDormeto() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("licenceNoticeDormeto"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property a_velnozo_sign() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("a_velnozo_sign"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
