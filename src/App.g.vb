' The half of App that Silverlight's build generates from App.xaml.
Partial Public Class App
    Private Sub InitializeComponent()
        System.Windows.Application.LoadComponent(Me, New Uri("/SilverLightDataGrid;component/App.xaml", UriKind.Relative))
    End Sub
End Class
