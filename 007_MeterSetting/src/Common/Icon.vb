' Builds image Uris for the meal and chart icons and also declares shell32 functions, the native
' SHFILEINFO and STRRET layouts and the IShellFolder and IExtractImage COM interfaces.
' GetAfterMealImage first looks for a file in the image folder under the application base
' directory and falls back to a pack URI resource. GetChartImage returns relative Uris and
' GetNoFoodImageIcon returns an absolute pack Uri. The three Uri builders keep no state between
' calls and read only the file name constants, so they can be called in any order.
Namespace Common
Public Class Icon
    Public Class ShellInterop
        ''' <summary>
        ''' Hands back, through ppshf, the IShellFolder for the desktop, which is the root of the
        ''' shell namespace, and returns the HRESULT as an Integer.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="SHGetDesktopFolder", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
        Public Shared Function SHGetDesktopFolder(<System.Runtime.InteropServices.Out()> ByRef ppshf As IShellFolder) As Integer
        End Function

        ''' <summary>
        ''' This overload takes the result buffer as a raw pointer, so cbSizeFileInfo must match the
        ''' size of the memory behind ppshf.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="SHGetFileInfo", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
        Public Shared Function SHGetFileInfo(ByVal pszPath As String, _
                                             ByVal dwFileAttributes As Integer, _
                                             ByVal ppshf As IntPtr, _
                                             ByVal cbSizeFileInfo As Integer, _
                                             ByVal uFlags As Integer) As Integer
        End Function

    End Class

    ''' <summary>
    ''' Mirrors the native SHFILEINFO field order; the name fields are fixed inline buffers of 260
    ''' and 80 characters, so the marshalled size depends on those SizeConst values.
    ''' </summary>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As IntPtr
        Public dwAttributes As Int32
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure


    ''' <summary>
    ''' The flags are combined with Or into uFlags; because SHGFI_LARGEICON is zero, SHGFI_ICON on
    ''' its own already selects the large icon, while SHGFI_ICON Or SHGFI_SMALLICON gives &amp;H101
    ''' for the small one.
    ''' </summary>
    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_LARGEICON As Integer = &H0
    Private Const SHGFI_SMALLICON As Integer = &H1

#Region "Icon Pat"
    ''' <summary>
    ''' Fills the SHFILEINFO passed by reference and returns nonzero on success; an hIcon obtained
    ''' with SHGFI_ICON belongs to the caller and must be released with DestroyIcon.
    ''' </summary>
    Private Declare Ansi Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
                                                                   ByVal dwFileAttributes As Int32, _
                                                                   ByRef psfi As SHFILEINFO, _
                                                                   ByVal cbFileInfo As Int32, _
                                                                   ByVal uFlags As Int32) As IntPtr
    ' Retrieve a HICON for our file.

    Public Shared MAX_PATH As Integer = 1024


    ''' <summary>
    ''' uType tells which of the members placed at offset 4 holds the name returned by
    ''' GetDisplayNameOf.
    ''' </summary>
    Public Structure STRRET_CSTR
        Public uType As Integer
        <System.Runtime.InteropServices.FieldOffset(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> Public pOleStr As String
        <System.Runtime.InteropServices.FieldOffset(4)> Public uOffset As Integer
        <System.Runtime.InteropServices.FieldOffset(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=520)> Public strName() As Byte
    End Structure


    ''' <summary>
    ''' Bit flags for the pdwFlags argument of GetLocation, combined with Or, for example ASPECT Or
    ''' QUALITY gives &amp;H204.
    ''' </summary>
    Public Enum IEIFLAG
        ASYNC = &H1
        CACHE = &H2
        ASPECT = &H4
        OFFLINE = &H8
        GLEAM = &H10
        SCREEN = &H20
        ORIGSIZE = &H40
        NOSTAMP = &H80
        NOBORDER = &H100
        QUALITY = &H200
    End Enum


    Public Structure SIZE
        Public cx As Integer
        Public cy As Integer
    End Structure

    ''' <summary>
    ''' GetLocation has to be called before Extract, which then returns an HBITMAP handle through
    ''' phBmpThumbnail.
    ''' </summary>
    <System.Runtime.InteropServices.ComImport(), _
    System.Runtime.InteropServices.Guid("BB2E617C-0920-11d1-9A0B-00C04FC2D6C1"), _
     System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IExtractImage
        <System.Runtime.InteropServices.PreserveSig()> _
        Sub GetLocation(ByVal pszPathBuffer As IntPtr, ByVal cch As Integer, ByRef pdwPriority As Integer, ByRef prgSize As SIZE, ByVal dwRecClrDepth As Integer, ByRef pdwFlags As Integer)
        <System.Runtime.InteropServices.PreserveSig()> _
        Sub Extract(ByRef phBmpThumbnail As IntPtr)
    End Interface

    ''' <summary>
    ''' COM calls these methods by vtable slot, so their declaration order must stay exactly as
    ''' written or calls reach the wrong method.
    ''' </summary>
    <System.Runtime.InteropServices.ComImport(), System.Runtime.InteropServices.Guid("000214E6-0000-0000-C000-000000000046"), System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IShellFolder
        Sub ParseDisplayName(ByVal hWnd As IntPtr, ByVal pbc As IntPtr, ByVal pszDisplayName As String, ByRef pchEaten As Integer, ByRef ppidl As IntPtr, ByRef pdwAttributes As Integer)
        Sub EnumObjects(ByVal hwndOwner As IntPtr, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByVal grfFlags As Integer, <System.Runtime.InteropServices.Out()> ByRef ppenumIDList As IntPtr)
        Sub BindToObject(ByVal pidl As IntPtr, ByVal pbcReserved As IntPtr, ByRef riid As Guid, ByRef ppvOut As IShellFolder)
        Sub BindToStorage(ByVal pidl As IntPtr, ByVal pbcReserved As IntPtr, ByRef riid As Guid, <System.Runtime.InteropServices.Out()> ByVal ppvObj As IntPtr)
        <System.Runtime.InteropServices.PreserveSig()> _
        Function CompareIDs(ByVal lParam As IntPtr, ByVal pidl1 As IntPtr, ByVal pidl2 As IntPtr) As Integer
        Sub CreateViewObject(ByVal hwndOwner As IntPtr, ByRef riid As Guid, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown), System.Runtime.InteropServices.Out()> ByRef ppvOut As Object)
        Sub GetAttributesOf(ByVal cidl As Integer, ByVal apidl As IntPtr, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByRef rgfInOut As Integer)
        Sub GetUIObjectOf(ByVal hwndOwner As IntPtr, ByVal cidl As Integer, ByRef apidl As IntPtr, ByRef riid As Guid, <System.Runtime.InteropServices.Out()> ByVal prgfInOut As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown), System.Runtime.InteropServices.Out()> ByRef ppvOut As Object)
        Sub GetDisplayNameOf(ByVal pidl As IntPtr, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByVal uFlags As Integer, ByRef lpName As STRRET_CSTR)
        Sub SetNameOf(ByVal hwndOwner As IntPtr, ByVal pidl As IntPtr, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpszName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByVal uFlags As Integer, ByRef ppidlOut As IntPtr)
    End Interface
#End Region

    ''' <summary>
    ''' 食後か食前かのアイコン取得を行う
    ''' </summary>
    ''' <param name="prmMeatDiv">食価区分</param>
    ''' <returns>アイコン</returns>
    ''' <remarks>食後か食前かのアイコン取得を行う</remarks>
    Public Shared Function GetAfterMealImage(ByVal prmMeatDiv As String) As Uri
        Dim rtnUri As Uri = Nothing
        ' Only "○" or "手動" produce an icon; any other value, including Nothing, returns Nothing.
        If prmMeatDiv = "○" Or prmMeatDiv = "手動" Then
            ' The path is the base directory plus "image\" plus the file name, for example C:\App\
            ' becomes C:\App\image\aftermeal.png, so a file placed there takes priority over the
            ' built-in resource.
            If IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory + "image\" + AFTER_MEAL_ICON_FILE) Then
                rtnUri = New Uri(AppDomain.CurrentDomain.BaseDirectory + "image\" + AFTER_MEAL_ICON_FILE, UriKind.Absolute)
            Else
                ' Resolving the relative resource path against the pack base yields an absolute
                ' application resource Uri.
                rtnUri = New Uri(New Uri("pack://application:,,,", UriKind.Absolute), New Uri("/Images/icon48_りんごかじる.png", UriKind.Relative))
            End If
        End If
        Return rtnUri
    End Function

    ''' <summary>
    ''' グラフオプション用アイコン(花か豚)取得
    ''' </summary>
    ''' <param name="prmDiv">0=花、1=豚</param>
    ''' <returns>アイコン</returns>
    Public Shared Function GetChartImage(ByVal prmDiv As Integer) As Uri
        Dim rtnUri As Uri = Nothing

        ' Values other than 0 and 1 match no Case, so the function returns Nothing.
        Select Case prmDiv
            Case 0 '花
                ' These Uris stay relative, so whatever consumes them decides what they resolve
                ' against.
                rtnUri = New Uri("/Images/ChartIcon/hana2.png", UriKind.Relative)
            Case 1 '豚
                rtnUri = New Uri("/Images/ChartIcon/buta_zenshin48.png", UriKind.Relative)
        End Select

        Return rtnUri
    End Function


    Public Shared Function GetNoFoodImageIcon() As Uri
        Dim rtnUri As Uri = Nothing


        Dim tmpUri As New Uri("/Images/icon2.png", UriKind.Relative)

        ' Combining the pack base with the relative path makes the Uri absolute, so it resolves
        ' the same way from any caller.
        rtnUri = New Uri(New Uri("pack://application:,,,", UriKind.Absolute), tmpUri)

        Return rtnUri

    End Function

    ''' <summary>
    ''' The file is looked up in the image folder under the application base directory, not among
    ''' the embedded resources.
    ''' </summary>
    Private Const AFTER_MEAL_ICON_FILE As String = "aftermeal.png"
    Private Const CONTROL_ICON_FILE As String = "cont.png"
    Private Const DEL_ICON_FILE As String = "del.png"
    Private Const TEMP_ERROR_ICON_FILE As String = "temperr.png"

End Class
End Namespace
