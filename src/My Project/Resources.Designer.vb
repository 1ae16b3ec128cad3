Namespace My.Resources

    ''' <summary>
    ''' The project's resources. The art of the Run!, Stop!, Test! and Dirs! buttons is missing, so their
    ''' image is a blank placeholder.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property _1RvAoP9eXcSJA4rSwwDA() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property
    End Module
End Namespace
