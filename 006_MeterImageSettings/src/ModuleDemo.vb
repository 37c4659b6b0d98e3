Module ModuleDemo
    ''' <summary>
    ''' Swaps the setting's &lt;%APP_PATH%&gt; placeholder for the executable's startup folder, so
    ''' the image path follows the install location.
    ''' </summary>
    Public ImageSaveDirectory As String = My.Settings.IMG_PATH_16Bit.Replace("<%APP_PATH%>", Application.StartupPath)
    Public FontSaveDirectry As String = AppDomain.CurrentDomain.BaseDirectory & "font"
    ''' <summary>
    ''' Relies on BaseDirectory ending with a separator, giving &lt;base&gt;\font\fontImag.bmp.
    ''' </summary>
    Public FontSavePath As String = FontSaveDirectry & "\fontImag.bmp"
    Public ImgListWidthDisp As Integer = 140
    Public ImgListHeightDisp As Integer = 158
End Module
