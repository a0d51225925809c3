Friend Class WinControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' This returns the ProductVersion of the assembly containing this control.
    ''' </summary>
    Public Function GetVersionNumber() As String

        Return Me.ProductVersion

    End Function

    ''' <summary>
    ''' This is True when called from a thread other than the one owning the control's handle.
    ''' </summary>
    Public Function IsInvokeRequired() As Boolean

        Return Me.InvokeRequired

    End Function

End Class
