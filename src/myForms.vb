''' <summary>
''' Shared holder through which Form1 reaches the spectrum window it draws on.
''' </summary>
Public Class myForms

    ''' <summary>
    ''' Backing field shared by all callers.
    ''' </summary>
    Shared m_SpectrumForm As System.Windows.Forms.Form
    Public Shared Property SpectrumForm() As System.Windows.Forms.Form

        Get
            Return m_SpectrumForm
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            m_SpectrumForm = Value
        End Set
    End Property

End Class
