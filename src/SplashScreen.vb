''' <summary>
''' Exposes the form's progress bar as unsigned properties, converting Val and MaxVal to and from
''' its Integer Value and Maximum so callers can report loading progress.
''' </summary>
Public Class SplashScreen
    Public Property Val() As UInteger
        Get
            Return CUInt(ProgressBar1.Value)
        End Get
        Set(ByVal value As UInteger)
            ProgressBar1.Value = CInt(value)
        End Set
    End Property

    Public Property MaxVal() As UInteger
        Get
            Return CUInt(ProgressBar1.Maximum)
        End Get
        Set(ByVal value As UInteger)
            ProgressBar1.Maximum = CInt(value)
        End Set
    End Property
    
End Class
