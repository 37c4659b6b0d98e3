Imports Xunit
Imports PatientSearch

''' <summary>010_PatientSearch: the search dialog's model, as MainWindow.Display drives it.</summary>
Public Class PatientSearchTests

    ''' <summary>
    ''' Seeds three patients into a fresh database and gives the model its own connected DBCommon.
    ''' Two IDs share a prefix and two names share a part, so partial matches can be told apart.
    ''' </summary>
    Private Function NewModel() As PatientSearchModel
        TestDb.Create()
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM) VALUES ('P0001', 'Yamada Taro')")
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM) VALUES ('P0002', 'Suzuki Hanako')")
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM) VALUES ('Q0100', 'Yamamoto Jiro')")
        Dim db As New PatientSearch.Common.DBCommon
        db.Connect()
        Return New PatientSearchModel(db)
    End Function

    Private Shared Function Ids(ByVal model As PatientSearchModel) As String
        ' The IDs are sorted and joined so the assertions don't depend on the order in which
        ' Search returns rows.
        Return String.Join(",", model.PatientList.Select(Function(r) r.PatientId).OrderBy(Function(s) s))
    End Function

    <Fact>
    Public Sub Search_ByPartOfIdOrName()
        Dim model As PatientSearchModel = NewModel()
        ' Part of an ID is enough: "P000" finds both P-patients but not Q0100.
        model.SearchPatientId = "P000"
        model.Search()
        Assert.Equal("P0001,P0002", Ids(model))
        Assert.Equal("Suzuki Hanako", model.PatientList.Single(Function(r) r.PatientId = "P0002").PatientName)

        model.SearchPatientId = String.Empty
        model.SearchPatientName = "Yama"
        model.Search()
        Assert.Equal("P0001,Q0100", Ids(model))

        ' Both given: a patient must match both.
        model.SearchPatientId = "Q"
        ' With the name still set to "Yama", adding "Q" leaves only the patient matching both.
        model.Search()
        Assert.Equal("Q0100", Ids(model))

        ' A non-matching ID with an empty name leaves the list empty, not holding the previous
        ' result.
        model.SearchPatientId = "X9"
        model.SearchPatientName = String.Empty
        model.Search()
        Assert.Empty(model.PatientList)
    End Sub

    <Fact>
    Public Sub Select_ReturnsPatientIdAndName()
        Dim model As PatientSearchModel = NewModel()
        model.SearchPatientId = "Q0100"
        model.Search()
        ' Once a row is selected, IsDataSave succeeds and copies that row's ID and name onto the
        ' model's PatientId and PatientName.
        model.SelectedPatient = model.PatientList(0)
        Assert.True(model.IsDataSave())
        Assert.Equal("Q0100", model.PatientId)
        Assert.Equal("Yamamoto Jiro", model.PatientName)
    End Sub

End Class
