' The pictures of ShowMsg's dialog. Their art is missing: each is a blank placeholder image.
Namespace My.Resources

    ''' <summary>
    ''' Being a module, its one property is reachable directly as My.Resources.Info, as are the
    ''' members of the other three modules.
    ''' </summary>
    Friend Module Resource6
        ''' <summary>
        ''' Each read builds a new Bitmap that the caller owns and may dispose, so two reads never
        ''' return the same object.
        ''' </summary>
        Friend ReadOnly Property Info As Bitmap
            Get
                Return New Bitmap(32, 32)
            End Get
        End Property
    End Module

    Friend Module Resource7
        Friend ReadOnly Property NotAllowed As Bitmap
            Get
                Return New Bitmap(32, 32)
            End Get
        End Property
    End Module

    Friend Module Resource8
        Friend ReadOnly Property Warning As Bitmap
            Get
                Return New Bitmap(32, 32)
            End Get
        End Property
    End Module

    Friend Module Resource9
        Friend ReadOnly Property Confirm As Bitmap
            Get
                Return New Bitmap(32, 32)
            End Get
        End Property
    End Module

End Namespace
