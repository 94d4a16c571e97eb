Namespace GeoTools
''' <summary>
''' The add-in's images. No image files ship, so both are blank placeholders of the size their
''' users show.
''' </summary>
Module ResourceImages

    ''' <summary>The 16x16 command bitmap.</summary>
    Public ReadOnly Property etgw_small As Bitmap
        Get
            Return New Bitmap(16, 16)
        End Get
    End Property

    ''' <summary>The background of the toolbar control's button and panel.</summary>
    Public ReadOnly Property etgw_command3 As Image
        Get
            Return New Bitmap(46, 24)
        End Get
    End Property

End Module
End Namespace
