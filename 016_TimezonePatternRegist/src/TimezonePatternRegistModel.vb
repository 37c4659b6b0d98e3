' Backs an editing screen for a named pattern of eight measurement times, each paired with a meal
' or bedtime label. Assigning PatternId either starts a blank pattern or loads a stored one
' through the shared DAO, and fills the name and the eight Zone properties, each of which raises
' PropertyChanged for binding. DataSave runs InputCheck, which checks the name and then the times,
' before RegistOrderData converts the zones back and passes one record to the DAO. RegistModeIns
' must be set before PatternId, because it decides whether a loaded pattern keeps its id or takes
' one from GetMaxPatternId.
Imports TimezonePatternRegist.Common
Public Class TimezonePatternRegistModel
    Inherits ViewModel

    ''' <summary>
    ''' Labels for Zone01 to Zone08 in the same order, used only to name the empty time in the E001
    ''' message.
    ''' </summary>
    Private Const ZoneName01 = "Before breakfast"
    Private Const ZoneName02 = "After breakfast"
    Private Const ZoneName03 = "Before lunch"
    Private Const ZoneName04 = "After lunch"
    Private Const ZoneName05 = "Before dinner"
    Private Const ZoneName06 = "After dinner"
    Private Const ZoneName07 = "Before bed"
    Private Const ZoneName08 = "Nighttime"
    Private Const TimeZoneName = "Meas. time zone"

    ''' <summary>
    ''' Placeholder shown in a zone that has no time yet; CheckTimeValue rejects any zone still
    ''' holding it.
    ''' </summary>
    Private Const Def_Init_ZoneValue As String = "--:--"
    Private Const PatternNameT As String = "the name of dietary conditions"
    ''' <summary>
    ''' Kept as a string because it is also passed as a message argument; InputCheck converts it to
    ''' a number when comparing the name length.
    ''' </summary>
    Private Const PatternNameLen As String = "30"

    Dim Messager As New KeyMessage

    ''' <summary>
    ''' One DAO instance serves loading, the duplicate-name check, saving and deleting, and
    ''' GetRecord(0) is read right after Loadby on this same instance.
    ''' </summary>
    Private _InfTimezonePatternDao As New Common.InfTimezonePatternDao

    Public Sub New()
        ' Starts the name as empty rather than Nothing; the zones stay Nothing until PatternId is
        ' assigned.
        PatternName = String.Empty
    End Sub

    Private _PatternId As String
    Public Property PatternId() As String
        Get
            Return _PatternId
        End Get
        Set(ByVal value As String)
            ' Assigning an id also loads or clears the zones; no PropertyChanged is raised for
            ' PatternId itself.
            SetPatternId(value)
        End Set
    End Property
    Private _PatternName As String
    Public Property PatternName() As String
        Get
            Return _PatternName
        End Get
        Set(ByVal value As String)
            _PatternName = value
            RaisePropertyChanged("PatternName")
        End Set
    End Property


    Private _Zone01 As String
    Public Property Zone01() As String
        Get
            Return _Zone01
        End Get
        Set(ByVal value As String)
            _Zone01 = value
            RaisePropertyChanged("Zone01")
        End Set
    End Property
    Private _Zone02 As String
    Public Property Zone02() As String
        Get
            Return _Zone02
        End Get
        Set(ByVal value As String)
            _Zone02 = value
            RaisePropertyChanged("Zone02")
        End Set
    End Property
    Private _Zone03 As String
    Public Property Zone03() As String
        Get
            Return _Zone03
        End Get
        Set(ByVal value As String)
            _Zone03 = value
            RaisePropertyChanged("Zone03")
        End Set
    End Property
    Private _Zone04 As String
    Public Property Zone04() As String
        Get
            Return _Zone04
        End Get
        Set(ByVal value As String)
            _Zone04 = value
            RaisePropertyChanged("Zone04")
        End Set
    End Property
    Private _Zone05 As String
    Public Property Zone05() As String
        Get
            Return _Zone05
        End Get
        Set(ByVal value As String)
            _Zone05 = value
            RaisePropertyChanged("Zone05")
        End Set
    End Property
    Private _Zone06 As String
    Public Property Zone06() As String
        Get
            Return _Zone06
        End Get
        Set(ByVal value As String)
            _Zone06 = value
            RaisePropertyChanged("Zone06")
        End Set
    End Property
    Private _Zone07 As String
    Public Property Zone07() As String
        Get
            Return _Zone07
        End Get
        Set(ByVal value As String)
            _Zone07 = value
            RaisePropertyChanged("Zone07")
        End Set
    End Property
    Private _Zone08 As String
    Public Property Zone08() As String
        Get
            Return _Zone08
        End Get
        Set(ByVal value As String)
            _Zone08 = value
            RaisePropertyChanged("Zone08")
        End Set
    End Property

    ''' <summary>
    ''' Read only inside SetPatternId, so it takes effect only if it is set before PatternId.
    ''' </summary>
    Private _RegistModeIns As Boolean
    Public Property RegistModeIns() As Boolean
        Get
            Return _RegistModeIns
        End Get
        Set(ByVal value As Boolean)
            _RegistModeIns = value
            RaisePropertyChanged("RegistModeIns")
        End Set
    End Property


    ''' <summary>
    ''' An empty id starts a new pattern: the id comes from GetMaxPatternId and every zone shows the
    ''' placeholder, while PatternName keeps its current value. Otherwise the pattern is loaded and
    ''' shown, and in insert mode it then takes an id from GetMaxPatternId, so the loaded contents
    ''' are saved under that id rather than the given one.
    ''' </summary>
    Private Sub SetPatternId(ByVal value As String)
        If value = String.Empty Then
            _PatternId = _InfTimezonePatternDao.GetMaxPatternId

            Zone01 = Def_Init_ZoneValue
            Zone02 = Def_Init_ZoneValue
            Zone03 = Def_Init_ZoneValue
            Zone04 = Def_Init_ZoneValue
            Zone05 = Def_Init_ZoneValue
            Zone06 = Def_Init_ZoneValue
            Zone07 = Def_Init_ZoneValue
            Zone08 = Def_Init_ZoneValue

        Else
            _InfTimezonePatternDao.Loadby(value)
            Dim rec As New Common.InfTimezonePatternDao.Record
            ' Only the record at index 0 is used, so the load must return the requested pattern
            ' first.
            rec = _InfTimezonePatternDao.GetRecord(0)
            With rec
                PatternName = .PatternName

                ' Stored values are turned into display form here; RegistOrderData reverses this
                ' with GetConvertTimeValueToString.
                Zone01 = Text.GetFormatTime(.Zone01)
                Zone02 = Text.GetFormatTime(.Zone02)
                Zone03 = Text.GetFormatTime(.Zone03)
                Zone04 = Text.GetFormatTime(.Zone04)
                Zone05 = Text.GetFormatTime(.Zone05)
                Zone06 = Text.GetFormatTime(.Zone06)
                Zone07 = Text.GetFormatTime(.Zone07)
                Zone08 = Text.GetFormatTime(.Zone08)

            End With
            If _RegistModeIns = True Then
                _PatternId = _InfTimezonePatternDao.GetMaxPatternId
            Else
                _PatternId = value
            End If
        End If
    End Sub


    ''' <summary>
    ''' InputCheck shows its own messages, so a failed check returns False with no further message;
    ''' only the outcome of the save shows I001 or E021.
    ''' </summary>
    Public Function DataSave() As Boolean
        DataSave = False
        If InputCheck() = False Then
            Return DataSave
        End If
        DataSave = RegistOrderData()

        If DataSave Then
            Messager.Show("I001")
        Else
            Messager.Show("E021", {"Register dietary conditions"})
        End If
        Return DataSave
    End Function
    ''' <summary>
    ''' Deletes by the current id without any input check; the DAO result alone decides which
    ''' message is shown.
    ''' </summary>
    Public Function DataDelete() As Boolean
        DataDelete = False
        DataDelete = _InfTimezonePatternDao.DeleteBy(_PatternId)
        If DataDelete Then
            Messager.Show("I002")
        Else
            Messager.Show("E021", {"Delete"})
        End If
        Return DataDelete
    End Function

    Private Function InputCheck() As Boolean

        ' A name made only of spaces counts as empty.
        If _PatternName Is Nothing OrElse Trim(_PatternName) = String.Empty Then
            Messager.Show("E001", {PatternNameT})
            Return False
        End If
        ' With the limit converted to 30, a 31-character name fails and a 30-character name
        ' passes.
        If Len(_PatternName) > PatternNameLen Then
            Messager.Show("E036", {PatternNameT, PatternNameLen})
            Return False
        End If

        ' CInt needs PatternId to hold a numeric id, so PatternId must be assigned before
        ' DataSave; the id is passed to the duplicate check along with the name.
        If _InfTimezonePatternDao.isExistPatternName(CInt(_PatternId), _PatternName) Then
            Messager.Show("E007", {PatternNameT})
            Return False
        End If

        If CheckTimeZone() = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Every zone must hold a time before the eight times are treated as a cycle, with each one
    ''' compared to the next and the last compared to the first. A day in order drops back at most
    ''' once, where it wraps past midnight, so two or more non-increasing steps fail with E017.
    ''' </summary>
    Private Function CheckTimeZone() As Boolean

        Dim rtn As Boolean = True
        Dim prmTimeZones As List(Of TimeZoneParam)
        Dim chk2 As Integer
        Dim errCount As Integer
        Dim errZone As Integer

        rtn = CheckTimezoneValue()
        If rtn = False Then
            Return rtn
        End If


        prmTimeZones = GetTimeZoneArray()
        chk2 = 0
        errCount = 0
        errZone = 0
        ' For example, if the converted values sort like 07:00, 08:00, 11:30, 13:00, 17:30, 19:00,
        ' 22:00, 02:00, only 22:00 to 02:00 drops and 02:00 to 07:00 rises, so errCount is 1 and
        ' the check passes; swapping the first two adds a second drop and fails.
        For i = 0 To prmTimeZones.Count - 1
            If i < prmTimeZones.Count - 1 Then
                chk2 = i + 1
            Else
                chk2 = 0
            End If

            ' The values are compared as strings and equal values count as a drop, so two adjacent
            ' zones with the same time, together with the wrap, reach errCount 2.
            If prmTimeZones(i).DateTimeValue >= prmTimeZones(chk2).DateTimeValue Then
                errCount += 1
                errZone = i
            End If
        Next

        If errCount >= 2 Then
            Messager.Show("E017", {TimeZoneName})
            Return False
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' The list must follow Zone01 to Zone08, because CheckTimeZone uses list position to decide
    ''' which zones are adjacent.
    ''' </summary>
    Private Function GetTimeZoneArray() As List(Of TimeZoneParam)

        Dim rtnTimeZones As New List(Of TimeZoneParam)

        Dim item As TimeZoneParam = GetTimeZoneParam(Zone01)
        rtnTimeZones.Add(item)
        item = GetTimeZoneParam(Zone02)
        rtnTimeZones.Add(item)
        item = GetTimeZoneParam(Zone03)
        rtnTimeZones.Add(item)
        item = GetTimeZoneParam(Zone04)
        rtnTimeZones.Add(item)
        item = GetTimeZoneParam(Zone05)
        rtnTimeZones.Add(item)
        item = GetTimeZoneParam(Zone06)
        rtnTimeZones.Add(item)
        item = GetTimeZoneParam(Zone07)
        rtnTimeZones.Add(item)
        item = GetTimeZoneParam(Zone08)
        rtnTimeZones.Add(item)
        Return rtnTimeZones

    End Function
    Private Function GetTimeZoneParam(ByVal prmTime As String) As TimeZoneParam

        Dim rtnTimeZone As New TimeZoneParam

        ' Only DateTimeValue is filled, and the ordering check depends on the string form
        ' GetConvertTimeToString returns.
        rtnTimeZone.DateTimeValue = Common.Text.GetConvertTimeToString(prmTime)

        Return rtnTimeZone
    End Function
    Private Class TimeZoneParam

        Public DateTimeValue As String
        Public ErrField As System.Windows.Controls.Control

    End Class
    ''' <summary>
    ''' Stops at the first zone still showing the placeholder, so only one E001 message appears;
    ''' Return Nothing in a Boolean function yields False.
    ''' </summary>
    Private Function CheckTimezoneValue() As Boolean
        If CheckTimeValue(Zone01, ZoneName01) = False Then
            Return Nothing
        End If
        If CheckTimeValue(Zone02, ZoneName02) = False Then
            Return Nothing
        End If
        If CheckTimeValue(Zone03, ZoneName03) = False Then
            Return Nothing
        End If
        If CheckTimeValue(Zone04, ZoneName04) = False Then
            Return Nothing
        End If
        If CheckTimeValue(Zone05, ZoneName05) = False Then
            Return Nothing
        End If
        If CheckTimeValue(Zone06, ZoneName06) = False Then
            Return Nothing
        End If
        If CheckTimeValue(Zone07, ZoneName07) = False Then
            Return Nothing
        End If
        If CheckTimeValue(Zone08, ZoneName08) = False Then
            Return Nothing
        End If
        Return True
    End Function
    Private Function CheckTimeValue(ByVal prmTime As String, ByVal ItemName As String) As Boolean

        Dim rtn As Boolean = True
        ' Only the exact placeholder is rejected here; any other text passes.
        If prmTime = Def_Init_ZoneValue Then
            Messager.Show("E001", {ItemName & "(Time)"})
            Return False
        End If

        Return rtn
    End Function

    ''' <summary>
    ''' Builds one record from the backing fields, converts each displayed time back to its stored
    ''' form, and returns the DAO's result unchanged.
    ''' </summary>
    Private Function RegistOrderData() As Boolean
        RegistOrderData = False
        Dim registRec As New Common.InfTimezonePatternDao.Record

        With registRec
            .PatternId = _PatternId
            .PatternName = _PatternName
            .Zone01 = Text.GetConvertTimeValueToString(_Zone01)
            .Zone02 = Text.GetConvertTimeValueToString(_Zone02)
            .Zone03 = Text.GetConvertTimeValueToString(_Zone03)
            .Zone04 = Text.GetConvertTimeValueToString(_Zone04)
            .Zone05 = Text.GetConvertTimeValueToString(_Zone05)
            .Zone06 = Text.GetConvertTimeValueToString(_Zone06)
            .Zone07 = Text.GetConvertTimeValueToString(_Zone07)
            .Zone08 = Text.GetConvertTimeValueToString(_Zone08)
        End With

        RegistOrderData = _InfTimezonePatternDao.RegistRec(registRec)

        Return RegistOrderData
    End Function
End Class
