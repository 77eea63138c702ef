Public NotInheritable Class SplashScreen

#Region " Private Members "
#End Region
   
    Private Sub SplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case My.Settings.Company
            Case "WELSAVO"
                ' Size includes the window border, unlike ClientSize.
                Size = New Size(498, 340)
                MainLayoutPanel.BackgroundImage = My.Resources.Firecat_Splash
            Case "Ixsara"
                Size = New Size(498, 305)
                MainLayoutPanel.BackgroundImage = My.Resources.FR3_cert_software
            ' SYDANIA and any unlisted company keep the designer's image and 496x358 client size.
            Case "SYDANIA"
        End Select
    End Sub
End Class
