Public Class ShowProperties

    ''' <summary>
    ''' PropertyGrid1 is created in InitializeComponent, so use it only after construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
