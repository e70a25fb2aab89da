Partial Class Clinic_Billdetails
    Inherits System.Windows.Forms.Form

End Class
