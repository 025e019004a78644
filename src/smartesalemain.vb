' Declares the application's main Windows Forms window for a device whose system library is
' CoreDll.dll (Windows CE), along with the native entry points it calls there. Most of the class
' is control fields and form-level state used by the rest of the partial class. The only logic
' here is the Main entry point, which runs the form, and GetDeviceID, which asks the HAL through
' KernelIoControl for the device identifier and formats it as hex text. GetDeviceID depends on the
' shared IOCTL code fields and on the ScreenBuff builder, which it clears and refills on each
' call.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SetLastError:=True is what lets GetDeviceID read the failure reason with
    ''' Marshal.GetLastWin32Error after a False return. Without it, that value would not reflect
    ''' this call. The output buffer is a byte array, so what the native side writes shows up in the
    ''' caller's array, and lpBytesReturned receives the count of bytes written.
    ''' </summary>
    <DllImport("CoreDll.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi)> _
Public Shared Function KernelIoControl(ByVal dwIoControlCode As Integer, _
                                        ByVal lpInBuf As IntPtr, _
                                        ByVal nInBufSize As Integer, _
                                        ByVal lpOutBuf As Byte(), _
                                        ByVal nOutBufSize As Integer, _
                                        ByRef lpBytesReturned As Integer) _
                                        As Boolean
    End Function
    ''' <summary>
    ''' Returns the handle of the window that has keyboard focus on the calling thread, or
    ''' IntPtr.Zero if none does.
    ''' </summary>
    <DllImport("coredll.dll")> _
    Public Shared Function GetFocus() As IntPtr
    End Function
    ''' <summary>
    ''' wParam and lParam are declared as Integer, so only 32-bit values pass through, and the
    ''' message result comes back as an Integer.
    ''' </summary>
    <DllImport("coredll.dll")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function
    ''' <summary>
    ''' SuppressMessage only silences the code-analysis rule about native handles for this
    ''' declaration; it changes nothing at run time.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2006:UseSafeHandleToEncapsulateNativeResources")> _
        <System.Runtime.InteropServices.DllImport("CoreDll.dll")> _
    Public Shared Sub GlobalMemoryStatus(ByVal lpBuffer As MEMORYSTATUS)
    End Sub
    ''' <summary>
    ''' The three ByRef arguments receive the pages given to the object store, the pages given to
    ''' program RAM, and the page size in bytes. Pages times page size gives bytes: for example,
    ''' 4096 pages of 4096 bytes is 16 MB.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("CoreDll.dll")> _
    Public Shared Function GetSystemMemoryDivision(ByRef lpdwStorePages As Integer,  _
      ByRef lpdwRamPages As Integer,  _
      ByRef lpdwPageSize As Integer  _
      ) As Integer

    End Function


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Application.Run shows a new instance and pumps messages on this thread until that form
    ''' closes, so Main does not return while the window is open.
    ''' </summary>
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New smartesalemain)
    End Sub

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' The control fields below are Nothing until InitializeComponent returns, so any constructor
    ''' code that touches them must come after that call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Nothing extra is released here; the base Form disposes its child controls itself.
        MyBase.Dispose(disposing)

    End Sub
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem

    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu2 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
#End Region


    'code add March 2011
    Dim Count As Integer = 0
    Dim Countd1 As Integer = 0
    Dim BottomRecord As Integer = 0
    Dim BottomRecord6 As Integer = 0
    Dim SelectedRow As Integer = 0
    'code add April 2011
    Dim InCode As Integer
    'code add May 2011
    Dim NextPhraseNo As Integer
    Dim FillerSeqNotext As String
    Dim PhraseSaveFile As String
    'code add 29 March 2012
    Dim Pg155 As Integer
    'code add 29 May 2012
    Dim Tdate As Date
    Dim Tdate1 As Date
    Dim Filler As String
    Dim FillerNow As String
    Dim FillerMeText1 As String
    Dim FillerMeText As String
    Dim FillerS3 As String
    Dim ResultListReturnFile As String
    Dim FillerSeq As String

    Dim FillerSort As String
    Dim FillerSort1 As String
    Dim FillerSort2 As String
    Dim FillerSeqSearch As String
    Dim Tab2 As Integer
    Dim Tab21 As Integer
    ''' <summary>
    ''' Declared with no As clause, Tab3, Tab4, Tab6 and Tab9 (like PAllcount, Pcount and YRate
    ''' below) are typed Object and late-bound. This compiles only with Option Strict Off.
    ''' </summary>
    Dim Tab3
    Dim Tab4
    Dim Tab6
    Dim Tab9
    ''' <summary>
    ''' Int16 holds -32768 to 32767, so assigning a value outside that range to Tab71 or Tab7 raises
    ''' an OverflowException.
    ''' </summary>
    Dim Tab71 As Int16 = 0
    Dim Tab7 As Int16 = 0
    Dim Dc1 As Integer
    Dim PAllcount
    Dim Pcount
    Dim DgId1 As Integer
    Dim LView1 As Integer
    Dim LView2 As Integer
    Dim LView3 As Integer
    Dim LView4 As Integer
    Dim LGrid1 As Integer
    Dim LGrid1Up As Integer
    Dim Pcom1 As Integer
    Dim Pcom2 As Integer
    Dim Buttonpress As Boolean
    Dim Loading As Boolean

    Dim XRate As Double
    Dim YRate
    Dim GotNo1 As Int16
    Dim SendNo As Int16
    Dim DotNo As Int16
    Dim OpenTextDir1a As String
    Dim OpenTextDir1b As String
    Dim FillerWriteSeqNo As String
    Dim FillerWriteFileStr As String
    Dim FillerWriteFileDir As String

    Dim MessageBody As String

    ''' <summary>
    ''' These DataView and DataSet fields start as Nothing and must be assigned before any member is
    ''' used.
    ''' </summary>
    Dim l_DataViewPublic As System.Data.DataView
    Dim l_DataView2 As System.Data.DataView
    Dim l_DataView22 As System.Data.DataView

    Dim m_DataSet4 As System.Data.DataSet


    Dim FillerDirName As String
    Dim FillerDir As String
    Dim FillerDir0 As String
    Dim FillerDir1 As String
    Dim FillerDir2 As String
    Dim DirS2 As String
    Dim DirS0 As String
    Dim EditFillerText As String
    Dim FullDir As String
    Dim FillerFirst As String
    Dim FillerSt3 As String
    Dim FillerSt4 As String

    'message scan
    Dim DataSeqNo As Integer
    Dim DataLong As Integer

    'message scan4
    Dim DataSeqNo4 As Integer
    Dim DataLong4 As Integer

    'message scan4
    Dim DataSeqNo33 As Long
    Dim DataLong33 As Long

    Dim L_DataSet5 As System.Data.DataSet

    Dim Eclo11 As Int16
    Dim Eclo111 As Int16
    Dim sr23 As System.IO.StreamReader

    ''' <summary>
    ''' Ws1 through Ws4 and Wte1 start with preset text, while Ws5 has no initializer and starts as
    ''' Nothing.
    ''' </summary>
    Dim Ws1 As String = "Warning:Register incorrect" 'state senario1
    Dim Wte1 As String = "0612345678"                'state senario2
    Dim Ws2 As String = "after a few minutes"        'state senario3
    Dim Ws3 As String = ""                           'state senario4
    Dim Ws4 As String = ""                           'state senario5
    Dim Ws5 As String
    ''' <summary>
    ''' Public rather than Dim, so these two values can be read and set from outside the form.
    ''' </summary>
    Public VBProgressBar1 As Long
    Public VBProgressBar2 As Long
    Dim RegStr As String
    Dim RegId As String
    Dim NoRegStr As String

    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu5 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem

    Friend WithEvents Label10 As System.Windows.Forms.Label


    'code add 10 sep 2011
    ''' <summary>
    ''' Win32 error codes a failed KernelIoControl can leave: 50 means the device does not support
    ''' the request, 122 means lpOutBuf was too small for the result.
    ''' </summary>
    Private Const ERROR_INSUFFICIENT_BUFFER As Int32 = 122

    'code add 7 March 2013
    Public DataDrawNoA2(6) As DataDrawinventory1
    ''' <summary>
    ''' GetDeviceID reuses this single builder on every call, and each ID byte adds two characters.
    ''' A capacity of 128 therefore covers 63 ID bytes plus the dash before it has to grow.
    ''' </summary>
    Private ScreenBuff As New System.Text.StringBuilder(128)
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem

    'public sub inventory module
    Private Shared METHOD_BUFFERED As Integer = 0
    Private Shared FILE_ANY_ACCESS As Integer = 0
    ''' <summary>
    ''' 257 is the device type in the high 16 bits of the control code.
    ''' </summary>
    Private Shared FILE_DEVICE_HAL As Integer = 257 '0x00000101
    ''' <summary>
    ''' Packs device type, access, function number and method the same way the Windows CTL_CODE
    ''' macro does. Here 257 × 65536 = 16842752, access adds 0, function 21 × 4 adds 84, and
    ''' buffered method adds 0, giving 16842836.
    ''' </summary>
    Private Shared IOCTL_HAL_GET_DEVICEID As Integer = (((FILE_DEVICE_HAL) * 65536) Or ((FILE_ANY_ACCESS) * 16384) Or ((21) * 4) Or (METHOD_BUFFERED))

    ''' <summary>
    ''' Reads the DEVICE_ID structure from the HAL and returns its preset-ID bytes in hex, "-", then
    ''' its platform-ID bytes in hex. The buffer grows to the size the HAL reports on error 122.
    ''' </summary>
    Friend Function GetDeviceID() As String
        ' 20 bytes is exactly the five 4-byte DEVICE_ID header fields, with no room yet for the ID
        ' bytes themselves, so the first call normally fails with error 122.
        Dim OutBuff(19) As Byte
        Dim dwOutBytes As Integer
        Dim nError, i As Integer
        ' The first DWORD tells the HAL how large the buffer is. BitConverter writes it in the
        ' platform's byte order, which is the order the native side reads.
        BitConverter.GetBytes(OutBuff.Length).CopyTo(OutBuff, 0)
        ' Each pass retries with the enlarged buffer. Any error other than 122 leaves the loop by
        ' throwing a Win32Exception carrying that code.
        Do While Not KernelIoControl(IOCTL_HAL_GET_DEVICEID, IntPtr.Zero, 0, OutBuff, OutBuff.Length, dwOutBytes)
            nError = Marshal.GetLastWin32Error()
            If nError <> ERROR_INSUFFICIENT_BUFFER Then
                Throw New System.ComponentModel.Win32Exception(nError)
            End If
            ' On error 122, the HAL has put the size it needs in the first DWORD. For example, a
            ' reported 48 gives ReDim OutBuff(47), a 48-byte array. ReDim without Preserve zeroes
            ' the array, which is why the length is written again on the next line.
            ReDim OutBuff(BitConverter.ToInt32(OutBuff, 0) - 1)
            BitConverter.GetBytes(OutBuff.Length).CopyTo(OutBuff, 0)
        Loop
        ' DEVICE_ID: size, preset-ID offset and length, platform-ID offset and length.
        Dim dwPresetIDOffset As Integer = BitConverter.ToInt32(OutBuff, 4)
        ' The offsets count from the start of OutBuff, so each offset plus its length must lie
        ' within the array, or the loops below raise IndexOutOfRangeException.
        Dim dwPresetIDBytes As Integer = BitConverter.ToInt32(OutBuff, 8)
        Dim dwPlatformIDOffset As Integer = BitConverter.ToInt32(OutBuff, 12)
        Dim dwPlatformIDBytes As Integer = BitConverter.ToInt32(OutBuff, 16)
        ' Clearing the shared builder keeps text from a previous call out of this result.
        ScreenBuff.Length = 0
        For i = 0 To dwPresetIDBytes - 1
            ' "X2" gives two upper-case hex digits per byte, with a leading zero, so byte 10
            ' becomes "0A".
            ScreenBuff.Append(OutBuff(dwPresetIDOffset + i).ToString("X2"))
        Next
        ScreenBuff.Append("-")
        For i = 0 To dwPlatformIDBytes - 1
            ScreenBuff.Append(OutBuff(dwPlatformIDOffset + i).ToString("X2"))
        Next
        ' For example, preset bytes 01 and AB with platform byte 10 return "01AB-10". If both
        ' lengths are 0, the result is just "-".
        Return ScreenBuff.ToString()
    End Function

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a different control to one
    ''' of these fields moves the bound handlers to the new instance.
    ''' </summary>
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu8 As System.Windows.Forms.MainMenu
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem37 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    ''' <summary>
    ''' ListBox1 and ContextMenu1, like every control field here, stay Nothing until something
    ''' assigns them.
    ''' </summary>
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem226 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem227 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu6 As System.Windows.Forms.MainMenu
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ListView3 As System.Windows.Forms.ListView
    Friend WithEvents MainMenu9 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu11 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem461 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents MenuItem44 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem49 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem51 As System.Windows.Forms.MenuItem
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem55 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu3 As System.Windows.Forms.MainMenu
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents MainMenu4 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents MenuItem56 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem57 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    ''' <summary>
    ''' The scroll bars' Value only moves between their Minimum and Maximum, so code reading it gets
    ''' a number in that range.
    ''' </summary>
    Friend WithEvents VScrollBar2 As System.Windows.Forms.VScrollBar
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem58 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem59 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem60 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem61 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem62 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem63 As System.Windows.Forms.MenuItem
    Friend WithEvents VScrollBar3 As System.Windows.Forms.VScrollBar
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' TextBox41 is the last control field declared; like the rest, it is Friend and so visible to
    ''' other code in the same assembly.
    ''' </summary>
    Friend WithEvents TextBox41 As System.Windows.Forms.TextBox
End Class
