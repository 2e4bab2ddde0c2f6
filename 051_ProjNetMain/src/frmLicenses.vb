Partial Class frmLicenses

End Class
