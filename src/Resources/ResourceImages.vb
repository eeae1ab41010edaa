Namespace My.Resources

    ''' <summary>
    ''' The build makes My.Resources.Resources a class from Resources.resx; this module lets the
    ''' code reach its images as My.Resources.banner_solleria and My.Resources.IconaSolleria.
    ''' </summary>
    <HideModuleName()> _
    Friend Module ResourceImages

        Friend ReadOnly Property banner_solleria() As System.Drawing.Bitmap
            Get
                Return Resources.banner_solleria
            End Get
        End Property

        Friend ReadOnly Property IconaSolleria() As System.Drawing.Icon
            Get
                Return Resources.IconaSolleria
            End Get
        End Property

    End Module

End Namespace
