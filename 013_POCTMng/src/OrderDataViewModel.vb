Public Class OrderDataViewModel
    Inherits ViewModel

    Public Property DataUnit As POCTDataDao.BGDataUnit
    Public Property IsSaveBtn As Boolean
End Class
