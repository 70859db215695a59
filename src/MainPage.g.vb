' The half of MainPage that Silverlight's build generates from MainPage.xaml.
Partial Public Class MainPage
    Friend WithEvents DataGrid1 As System.Windows.Controls.DataGrid

    Private Sub InitializeComponent()
        System.Windows.Application.LoadComponent(Me, New Uri("/SilverLightDataGrid;component/MainPage.xaml", UriKind.Relative))
        DataGrid1 = CType(FindName("DataGrid1"), System.Windows.Controls.DataGrid)
    End Sub
End Class
