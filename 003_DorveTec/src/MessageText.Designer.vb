Module MessageText
    Public Const MESSAGE_BOX_HEADER As String = "MEQNET SMBG Viewer for GLUCOCARD S"
    Public Const MESSAGE_NO_DATA As String = "No mesurement data found. Please disconnect the cable."
    Public Const MESSAGE_NO_COVEED_METER As String = "This meter is not supported. Please connect a supported meter."
    Public Const MESSAGE_RECIVE_DATA_COMPLATE As String = "Data transfer has been completed. Please disconnect the cable."
    Public Const MESSAGE_SETTING_READ_ERROR As String = "cannot read setting information."
    Public Const MESSAGE_SETTING_WRITE_ERROR As String = "cannot write setting information."
    Public Const MESSAGE_SETTING_READ_COMPLATE As String = "Disconnect the cable."
    Public Const MESSAGE_SETTING_UNREAD_CABLE_DISCONNECTED As String = "Cannot receive normally because cable has been disconnected from the meter."
    Public Const MESSAGE_HYPO_VALUE_ERROR As String = "Please input value 10 ～ 120."
    Public Const MESSAGE_METER_SETUP_INIT As String = "Connect a meter to receive the settings."
    Public Const MESSAGE_METER_SETUP_EDIT As String = "You can change the settings. After changing, click [write]," + vbCrLf + "and connect a meter to save the new settings."
    Public Const MESSAGE_METER_SETUP_CONNECT As String = "Connect a meter."
    Public Const MESSAGE_METER_CONNECT As String = "Please connect the meter."

    Public Const MESSAGE_SETTING_METER_FINFISH As String = "Writeing Completed. Disconnect the cable." & vbCrLf & _
        "Please receive the present Setting, in case you change the setting."

    Public Const MESSAGE_DATA_CLEAR_INIT As String = "Delete all data from meter." & vbCrLf & _
        "Are you sure? Click on [Data Clear] button," + vbCrLf + _
        " connect a meter."
    Public Const MESSAGE_SETTING_DISPLAY_FINISH As String = "Connect a meter to recive the settings."
    Public Const MESSAGE_DATA_CLEAR_ERROR As String = "Can not delete the memory data."
    Public Const MESSAGE_DATA_CLEAR_COMPLATE As String = "Memory data has been deleted. Please disconnect the cable."
    Public Const MESSAGE_DATA_CLEAR_METER_ERROR As String = "Cannot receive normally because cable has been disconnected from the blood sugar."

End Module
