Public Class frmErrors
    ''' <summary>
    ''' The failed contacts with all their columns, beside the error list shown in dgErrs.
    ''' </summary>
    Public FullData As DataTable
End Class
