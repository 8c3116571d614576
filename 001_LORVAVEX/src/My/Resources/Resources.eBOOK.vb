Namespace My.Resources
    Partial Friend Module Resources
        ''' <summary>The background of the eBOOK administration window (xEBM100012).</summary>
        Friend ReadOnly Property areadiseno() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("areadiseno", Culture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
