Option Strict On

Imports System
Imports System.IO
Imports System.IO.Directory
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class clsFileCopy
    ' ICIs. file atributes
    Private Enum FO_Func As Integer 'je to enum s integer values
        FO_MOVE = &H1
        FO_COPY = &H2
        FO_DELETE = &H3
        FO_RENAME = &H4

        ''' <summary>
        ''' FO_ values go in wFunc and FOF_ values in fFlags; they overlap (FO_MOVE and
        ''' FOF_MULTIDESTFILES are both 1), so never mix them in one field.
        ''' </summary>
        FOF_MULTIDESTFILES = &H1
        FOF_ALLOWUNDO = &H40
        FOF_NOCONFIRMATION = &H10 'neni pak potreba odpovidat na zadny dialogovy okno, deje se to automaticky
        FOF_NOCONFIRMMKDIR = &H200 'vytvareni adresarů automaticky během operací, např. ruční zadání targetu, který neexistuje..

    End Enum

    Private Structure SHFILEOPSTRUCT
        Public hwnd As IntPtr
        Public wFunc As FO_Func
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public pFrom As String
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public pTo As String
        Public fFlags As UInt16
        Public fAnyOperationsAborted As Boolean
        Public hNameMappings As IntPtr
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public lpszProgressTitle As String
    End Structure

    Private Structure SHFILEINFO
        Public hIcon As IntPtr ' : ikona
        Public iIcon As IntPtr ' : index ikony
        Public dwAttributes As UInt16 ' : SFGAO_ flags
        ''' <summary>
        ''' The fixed buffer sizes, 260 and 80, must stay as they are because the struct size is
        ''' passed at the call.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    'použito při získání ikony
    Public Const SHGFI_LARGEICON As UShort = 0 '  32x32 pixels
    Public Const SHGFI_SMALLICON As UShort = 1 ' 16x16 pixels
    Public Const SHGFI_ICON As UShort = &H100 ' get icon 


    Private Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfo" _
        (<MarshalAs(UnmanagedType.LPStr)> ByVal pszPath As String, ByVal dwFileAttributes As UInt16, ByRef psfi As SHFILEINFO, ByVal cbSizeFileInfo As UInt16, ByVal uFlags As UInt16) As IntPtr

    Private Declare Unicode Function SHFileOperation Lib "shell32.dll" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Integer

    Private Shared _ShFile As SHFILEOPSTRUCT

    ''' <summary>
    ''' The shell reads each path list as null-separated paths ending in two nulls, so callers
    ''' must build sSource and sTarget that way.
    ''' </summary>
    Public Shared Sub CopyFiles(ByVal sSource As StringBuilder, ByVal sTarget As StringBuilder)
        Try
            _ShFile.lpszProgressTitle = "Synchronisation..."
            _ShFile.wFunc = FO_Func.FO_COPY
            ' With MULTIDESTFILES, pTo names one destination per source, in the same order.
            ' The flags 0x40|0x1|0x10|0x200 give 0x251 (593), which fits in 16 bits.
            _ShFile.fFlags = CUShort(FO_Func.FOF_ALLOWUNDO Or FO_Func.FOF_MULTIDESTFILES Or FO_Func.FOF_NOCONFIRMATION Or FO_Func.FOF_NOCONFIRMMKDIR)

            'není nutný dvůjtečka za C
            _ShFile.pFrom = sSource.ToString
            _ShFile.pTo = sTarget.ToString
            SHFileOperation(_ShFile)
        Catch exx As Exception
            clsModule.ShowWarning(exx.Message)
        End Try
    End Sub

    Public Shared Function GetIcon(ByVal sPath As String) As Icon
        Dim oShinfo As SHFILEINFO
        oShinfo = New SHFILEINFO
        'get icon
        SHGetFileInfo(sPath, 0, oShinfo, CUShort(Marshal.SizeOf(oShinfo)), SHGFI_ICON Or SHGFI_SMALLICON)
        ' If the shell finds no icon, hIcon stays zero and Icon.FromHandle throws.
        ' Icon.FromHandle ne possède pas le handle du shell : en garder une copie, puis le libérer.
        Dim oIcon As Icon = CType(Icon.FromHandle(oShinfo.hIcon).Clone, Icon)
        DestroyIcon(oShinfo.hIcon)
        Return oIcon
    End Function

End Class
