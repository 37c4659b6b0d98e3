Public Class OrderSearchViewModel
    Inherits ViewModel
    Public Sub New(prmBtnType As EnumBtnType)
    End Sub
    Public Property SaveTarget As Common.DataOrderDao.Record
End Class
