Public Class ViewProcedure

    ''' <summary>
    ''' Controls exist only after InitializeComponent, so set richProcedure text after construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
