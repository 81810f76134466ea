Imports System.Drawing.Printing
''' <summary>
''' A shared slot for the form that zoom and shift redraw onto. It stays Nothing until it is set.
''' </summary>
Public Class myForms

    Shared m_CustomerForm As System.Windows.Forms.Form
    Public Shared Property CustomerForm() As System.Windows.Forms.Form

        Get
            Return m_CustomerForm
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            m_CustomerForm = Value
        End Set
    End Property

End Class
