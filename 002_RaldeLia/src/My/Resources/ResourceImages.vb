' The images that the files read as members of My.Resources.Resources and that Resources.Designer.vb
' lacks: each reads its entry of Resources.resx (the shared blank placeholder), as the others do.
Namespace My.Resources
    Partial Friend Module Resources
        Private Function Picture(ByVal name As String) As System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name, resourceCulture), System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property et_geowizards_v100() As System.Drawing.Bitmap
            Get
                Return Picture("et_geowizards_v100")
            End Get
        End Property

        Friend ReadOnly Property log_16() As System.Drawing.Bitmap
            Get
                Return Picture("log_16")
            End Get
        End Property

        Friend ReadOnly Property register_16() As System.Drawing.Bitmap
            Get
                Return Picture("register_16")
            End Get
        End Property

        Friend ReadOnly Property request_16() As System.Drawing.Bitmap
            Get
                Return Picture("request_16")
            End Get
        End Property

        Friend ReadOnly Property setting_up_16() As System.Drawing.Bitmap
            Get
                Return Picture("setting_up_16")
            End Get
        End Property

        Friend ReadOnly Property success_16() As System.Drawing.Bitmap
            Get
                Return Picture("success_16")
            End Get
        End Property
    End Module
End Namespace
