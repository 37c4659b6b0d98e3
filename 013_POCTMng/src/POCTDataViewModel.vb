Public Class POCTDataViewModel
    Inherits ViewModel

    Public Property DataUnit As POCTDataDao.BGDataUnit
    Public Property IsSaveBtn As Boolean
End Class
