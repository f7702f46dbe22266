' Declares the program's shared state and nothing that runs: entry points into native libraries
' and the Windows API, fixed codes for reports, raw-data formats, languages, network kinds and
' menu commands, and public fields for pick points, coordinate lists, version and license flags,
' docked panes and single form instances. Every member is reached by its bare name from anywhere
' in the project. Any routine may therefore read or overwrite any field, and a value set by one
' tool stays until something assigns it again. Option Explicit On requires every variable to be
' declared. Option Strict Off lets the Object and untyped fields below be used through late
' binding and implicit conversions.
Option Strict Off
Option Explicit On

Partial Module MODULE11
    ''' <summary>
    ''' Takes its point, raw, DXF, report, log and output-table data as file names, together with
    ''' standard deviations, limits and an iteration count. Iteration_Num is declared Double even
    ''' though it counts iterations, so a whole number such as 10 is passed as 10.0. Poly is a Short
    ''' selector, and the result is a Short.
    ''' </summary>
    Public Declare Function Adjustment Lib "Traverse.dll" (ByVal FNPNT As String, ByVal FNRAW As String, ByVal FNDXFPNT As String, ByVal FNDXFLINES As String, ByVal FNREPORT As String, ByVal FNLOG As String, ByVal Std_d As Double, ByVal Std_l As Double, ByVal Std_l_ppm As Double, ByVal Max_Epsilon As Double, ByVal Max_DeltaL As Double, ByVal Iteration_Num As Double, ByVal FNVTPV As String, ByVal Poly As Short) As Short
    ''' <summary>
    ''' LoadDataAndCreateCellsDll3, GetHeightDll3 and DestroyDll3 all take an Integer ObjPtr of the
    ''' same type that CreateDll3 returns. The load call pairs a coordinate file with a file named
    ''' trifile, the same parameter name the triangulation calls below use.
    ''' </summary>
    Public Declare Function LoadDataAndCreateCellsDll3 Lib "DLL3.dll" (ObjPtr As Integer, ByVal CoorFile As String, ByVal trifile As String) As Boolean
    ''' <summary>
    ''' Leaving out the optional arguments sends EnableInterpolation = 1, FindClosest = 0 and
    ''' SearchRadius = 10, so GetHeightDll3(obj, x, y) equals GetHeightDll3(obj, x, y, 1, 0, 10). X
    ''' and Y go in as Double, but the height comes back as Single with about seven significant
    ''' digits, so 1234.567 keeps roughly millimetre precision.
    ''' </summary>
    Public Declare Function GetHeightDll3 Lib "DLL3.dll" (ObjPtr As Integer, X As Double, Y As Double, Optional EnableInterpolation As Short = 1, Optional FindClosest As Short = 0, Optional SearchRadius As Double = 10) As Single
    ''' <summary>
    ''' The Integer returned here has the type the other three DLL3 calls take as ObjPtr.
    ''' DestroyDll3 is the matching entry point for releasing what this call creates.
    ''' </summary>
    Public Declare Function CreateDll3 Lib "DLL3.dll" () As Integer
    Public Declare Sub DestroyDll3 Lib "DLL3.dll" (ObjPtr As Integer)

    ''' <summary>
    ''' Uses the ANSI entry point. lpszLongPath must already be a string padded to cchBuffer
    ''' characters, for example Space(260) with cchBuffer 260, because the API writes into that
    ''' buffer. The return value is the number of characters written, a larger number giving the
    ''' size needed when the buffer is too short, or 0 on failure. The caller must cut the buffer to
    ''' the returned length.
    ''' </summary>
    Public Declare Function GetLongPathName Lib "kernel32" Alias "GetLongPathNameA" (ByVal lpszShortPath As String, ByVal lpszLongPath As String, ByVal cchBuffer As Integer) As Integer
    'close a handle of DLL file
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

    ''' <summary>
    ''' Fills the WIN32_FIND_DATA passed ByRef with the first entry matching lpFileName, which may
    ''' contain * and ? wildcards. It returns a search handle, or -1 when nothing matches, so -1
    ''' means the file or pattern was not found.
    ''' </summary>
    Public Declare Function FindFirstFile Lib "kernel32" Alias "FindFirstFileA" (ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As Integer
    ''' <summary>
    ''' Opens lpFile with the verb in lpOperation, for example "open", in the same way the shell
    ''' does. A return value above 32 means success, and 32 or less is an error code. nShowCmd sets
    ''' the window state of whatever program gets started.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    'return the screen resolution
    Public Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' GetDC(0) returns the device context of the whole screen, which GetDeviceCaps needs. With
    ''' LOGPIXELSX it then gives pixels per logical inch, for example 96 at 100 percent scaling or
    ''' 144 at 150 percent. Every GetDC must be followed by ReleaseDC with the same window and
    ''' context, or the context leaks.
    ''' </summary>
    Public Declare Function GetDC Lib "user32" (ByVal hwnd As Integer) As Integer

    Public Declare Function ReleaseDC Lib "user32" (ByVal hwnd As Integer, ByVal hdc As Integer) As Integer

    ''' <summary>
    ''' Both triangulation entry points take every data argument as a file name and return an
    ''' Integer. TriangulateXml replaces the coordinate file of TriangulateIt with an XML file plus
    ''' a SurfaceName that picks one surface out of it, and it has no InputType selector.
    ''' </summary>
    Public Declare Function TriangulateIt Lib "delaunay.dll" (ByVal CoorFile As String, ByVal BrLineFile As String, ByVal CoorFile1 As String, ByVal SegFile1 As String, ByVal trifile As String, ByVal InputType As Short) As Integer
    Public Declare Function TriangulateXml Lib "delaunay.dll" (ByVal XmlFile As String, ByVal SurfaceName As String, ByVal BrLineFile As String, ByVal CoorFile1 As String, ByVal SegFile1 As String, ByVal trifile As String) As Integer
    Public Const LOGPIXELSX As Short = 88

    ''' <summary>
    ''' The predefined registry roots are written in hex with the top bit set, so as 32-bit Integer
    ''' values they are negative. &amp;H80000000 is -2147483648, &amp;H80000001 is -2147483647 and
    ''' &amp;H80000002 is -2147483646.
    ''' </summary>
    Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Public Const HKEY_CURRENT_USER As Integer = &H80000001
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    ''' <summary>
    ''' Registry value types: REG_SZ for a string and REG_DWORD for a 32-bit number.
    ''' </summary>
    Public Const REG_SZ As Short = 1
    Public Const REG_DWORD As Short = 4

    ''' <summary>
    ''' The WOW64 view flags are ORed into an access mask with a right such as KEY_QUERY_VALUE, to
    ''' pick the 64-bit or 32-bit registry view whatever the bitness of the running process.
    ''' KEY_QUERY_VALUE Or KEY_WOW64_64KEY is &amp;H101, and with KEY_WOW64_32KEY it is &amp;H201.
    ''' </summary>
    Public Const KEY_WOW64_64KEY As Integer = &H100
    Public Const KEY_WOW64_32KEY As Integer = &H200
    Public Const KEY_QUERY_VALUE As Integer = &H1
    Public startdlg As start
    Public gMutexHandle As Object

    ''' <summary>
    ''' These fields, and ly and ry below, are declared As Object. They accept any value, and every
    ''' operation on them is resolved at run time. Arithmetic on them compiles only because Option
    ''' Strict Off allows the implicit conversions.
    ''' </summary>
    Public rx As Object
    Public lx As Object
    Public di As Object
    Public dj As Object


    Public ly As Object
    Public ry As Object
    Public lh As Short
    Public ny As Integer
    Public Nx As Integer
    Public nn As Integer
    Public project As String
    Public trueproject As String
    Public AutoSaveProcess As Boolean
    Public lastx As Double
    Public lasty As Double
    ''' <summary>
    ''' Injects a synthetic key event into the input stream as if it were typed. A full keystroke
    ''' needs two calls, the second with the key-up flag 2 in dwFlags, otherwise the key stays
    ''' logically held down.
    ''' </summary>
    Public Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    ''' <summary>
    ''' Searches the children of hWndParent that come after hWndChildAfter, so passing each result
    ''' back in as hWndChildAfter walks every matching child in turn. A hWndParent of 0 searches
    ''' top-level windows, and Nothing for the class or title matches any. It returns 0 when nothing
    ''' more matches.
    ''' </summary>
    Public Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWndParent As Integer, ByVal hWndChildAfter As Integer, ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    ''' <summary>
    ''' pwszKLID is an eight-character hexadecimal layout identifier string such as KEY_LATIN or
    ''' KEY_BIDI. flags can combine KLF_ACTIVATE and KLF_REORDER, 1 Or 8 = 9. The return value is a
    ''' layout handle, or 0 on failure.
    ''' </summary>
    Public Declare Function LoadKeyboardLayout Lib "user32" Alias "LoadKeyboardLayoutA" (ByVal pwszKLID As String, ByVal flags As Integer) As Integer
    Public Const KEY_LATIN As String = "00000409"
    Public Const KEY_BIDI As String = "0000040D"
    Public Const LANG_ENGLISH As Integer = 9
    Public Const KLF_ACTIVATE As Integer = 1
    Public Const KLF_REORDER As Integer = 8
    ''' <summary>
    ''' Locale information index for the decimal separator. The separator it reports decides whether
    ''' text such as "12,5" or "12.5" parses as twelve and a half under the current locale.
    ''' </summary>
    Public Const LOCALE_SDECIMAL As Integer = 14
    Public Const MB_TOPMOST As Integer = &H40000
    ''' <summary>
    ''' Platform identifiers as reported in the platform field of the operating system version
    ''' information; 2 marks the NT family.
    ''' </summary>
    Public Const VER_PLATFORM_WIN32s As Short = 0
    Public Const VER_PLATFORM_WIN32_WINDOWS As Short = 1
    Public Const VER_PLATFORM_WIN32_NT As Short = 2
    Public Const PROCESS_ALL_ACCESS As Integer = &H1F0FFF
    ''' <summary>
    ''' Indexes for GetSystemMetrics: 16 asks for the client width of a full-screen window, and 30
    ''' for the width of a caption-bar button.
    ''' </summary>
    Public Const sm_cxfullscreen As Short = 16
    Public Const SM_CXSIZE As Short = 30
    Public Const maxi As Short = 256
    Public KnowPoint As KnowPoints
    ''' <summary>
    ''' Relationship codes for the Windows GetWindow call. GW_HWNDFIRST followed by repeated
    ''' GW_HWNDNEXT walks sibling windows in z-order, and GW_Child starts at the first child window.
    ''' </summary>
    Public Const GW_HWNDFIRST As Short = 0
    Public Const GW_HWNDLAST As Short = 1
    Public Const GW_HWNDNEXT As Short = 2
    Public Const GW_HWNDPREV As Short = 3
    Public Const GW_OWNER As Short = 4
    Public Const GW_Child As Short = 5
    Public Const WM_CHAR As Integer = &H102
    ''' <summary>
    ''' EM_GETSEL returns the selection start in the low 16 bits and the end in the high 16 bits. A
    ''' selection from 3 to 7 comes back as &amp;H70003, so the start is result And &amp;HFFFF and
    ''' the end is result &gt;&gt; 16.
    ''' </summary>
    Public Const EM_GETSEL As Integer = &HB0
    ''' <summary>
    ''' hWndInsertAfter sets the z-order position, for example -1 to keep the window above all
    ''' non-topmost windows. Bits in wFlags can make the call ignore the position or size arguments.
    ''' </summary>
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Public NetWork As Boolean
    ''' <summary>
    ''' These alignment and reading-direction values belong to several unrelated Win32 call
    ''' families, so each means something only with the family its prefix names. ES_RIGHT, SS_RIGHT
    ''' and DT_RIGHT are all 2 yet apply to edit controls, static controls and text drawing
    ''' respectively.
    ''' </summary>
    Public Const C2_LEFTTORIGHT As Integer = 1
    Public Const WVR_ALIGNRIGHT As Integer = &H80
    Public Const WB_RIGHT As Short = 1
    Public Const TPM_RIGHTALIGN As Integer = &H8
    Public Const TA_RIGHT As Short = 2
    Public Const SS_RIGHT As Integer = &H2
    Public Const SBS_RIGHTALIGN As Integer = &H4
    Public Const RT_STRING As Short = 6
    Public Const MWT_RIGHTMULTIPLY As Short = 3
    Public Const FS_HEBREW As Integer = &H20
    Public Const FLI_GLYPHS As Integer = &H40000
    Public Const ES_RIGHT As Integer = &H2
    Public Const DT_RIGHT As Integer = &H2
    Public Const C2_RIGHTTOLEFT As Integer = 2
    Public Const ES_RTL_READING As Integer = &H8000
    Public Const ES_LEFT As Integer = &H0
    Public Const EM_SETALIGN As Integer = &H441
    ''' <summary>
    ''' While a process opened with OpenProcess and PROCESS_QUERY_INFORMATION is still running,
    ''' GetExitCodeProcess writes STILL_ACTIVE (259) into lpExitCode. A process that really exits
    ''' with code 259 therefore looks the same as one still running.
    ''' </summary>
    Public Const STILL_ACTIVE As Integer = &H103
    Public Const PROCESS_QUERY_INFORMATION As Integer = &H400
    ''' <summary>
    ''' Virtual-key codes for GetAsyncKeyState. VK_LBUTTON and VK_RBUTTON read the mouse buttons
    ''' through the same call.
    ''' </summary>
    Public Const VK_ESCAPE As Integer = &H1B
    Public Const VK_RBUTTON As Integer = &H2
    Public Const VK_LEFT As Integer = &H25
    Public Const VK_RIGHT As Integer = &H27
    Public Const VK_UP As Integer = &H26
    Public Const VK_DOWN As Integer = &H28
    Public Const VK_LBUTTON As Integer = &H1
    Public Const VK_F11 As Integer = &H7A
    Public Const VK_RETURN As Integer = &HD
    Public Const WM_CLICK As Short = &HF5
    ''' <summary>
    ''' HEBREW_CHARSET is the character-set number used when creating a font, while FS_HEBREW above
    ''' is a bit in a font's code-page signature. They identify the same script in different
    ''' structures.
    ''' </summary>
    Public Const HEBREW_CHARSET As Short = 177
    Public Const HORZSIZE As Short = 4
    Public Const VERTSIZE As Short = 6

    ''' <summary>
    ''' The Short result has its top bit set while the key is down, so it is negative then.
    ''' (GetAsyncKeyState(VK_ESCAPE) And &amp;H8000) &lt;&gt; 0 detects a held Escape key. The low
    ''' bit only reports a press since an earlier call and can be cleared by other programs.
    ''' </summary>
    Public Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Short
    ''' <summary>
    ''' Returns 0 when the process cannot be opened, for example when it has already ended or access
    ''' is refused. A nonzero handle must later go to CloseHandle.
    ''' </summary>
    Public Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
    Public Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Integer, ByRef lpExitCode As Integer) As Integer
    ''' <summary>
    ''' lParam is ByRef, so the address of the Integer is sent rather than its value. SendMessage
    ''' waits until the target window procedure has handled the message. PostMessage only queues it
    ''' and returns at once, so only SendMessage can hand back a value written through lParam before
    ''' the caller continues.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds. On the UI thread no
    ''' repainting or input handling happens meanwhile, so Sleep(500) freezes the windows for half a
    ''' second.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function GetDesktopWindow Lib "user32" Alias "GetDesktopWindow" () As Integer
    ''' <summary>
    ''' Counts milliseconds since the system started. Read as a signed Integer, it turns negative
    ''' after 2^31 ms, about 24.8 days of uptime, and wraps to zero after about 49.7 days.
    ''' </summary>
    Public Declare Function GetTickCount Lib "kernel32" Alias "GetTickCount" () As Integer
    ''' <summary>
    ''' Moves an existing window, for example one found with FindWindow or FindWindowEx, inside
    ''' another window. It returns the previous parent handle, or 0 on failure.
    ''' </summary>
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer

    ''' <summary>
    ''' All four are Double because in VB.NET a single As clause at the end of a list applies to
    ''' every name in it.
    ''' </summary>
    Public Ymin As Double, Xmin As Double, Xmax As Double, Ymax As Double

    ''' <summary>
    ''' Each name has its own As clause, so findn is a String, the two coordinates are Double and
    ''' findh is a Single, the same type GetHeightDll3 returns.
    ''' </summary>
    Public findn As String, findY As Double, findx As Double, findh As Single
    'for tplanes
    Public tplanes_lastx As Double, tplanes_lasty As Double

    Public tnetfirst As Short, firstchecker As Short, viewfirst As Short
    Public panfirst As Short, pan_FcX As Double, pan_FcY As Double
    Public pan_EcX As Double, pan_EcY As Double
    Public Tsectfirst As Short, tsclast As Short, Tsections_print As Short
    Public vbnew As DXFINVB.LogRECT
    Public EXTENTS_MAX As DXFINVB.LogRECT
    Public sect_firstchecker As Byte

    ''' <summary>
    ''' With no As clause at all these two are Object, unlike the Double pairs used for other last
    ''' points. The same holds for econtours_first, d3_first, printingfirst, d0, acadAppPS, acadDoc
    ''' and ICAD.
    ''' </summary>
    Public sect_lastx, sect_lasty
    Public swin As DXFINVB.LogRECT
    Public Borders(,) As Short

    ''' <summary>
    ''' Arrays declared with empty parentheses start as Nothing. This includes this one, Borders,
    ''' the radius arrays and the x/y/h lists below. UBound or indexing on one before a ReDim
    ''' throws, and ReDim without Preserve throws away earlier contents.
    ''' </summary>
    Public Planes() As planes_type

    Public currplane As planecoor
    Public plcurradius() As planradius
    Public tbcurradius() As pradius
    Public dbcurradius() As pradius
    Public colorsender As Short
    Public ddelete_press As Boolean, dback_press As Boolean

    'for dplanes
    Public dnetfirst As Short
    Public deplanes() As dplanes_type
    Public dcurrplane As planecoor


    'for legend
    Public lsfirst As Short, fromx As Double, fromy As Double, fromh As Double
    Public tox As Double, toy As Double, toh As Double
    Public dcontours_first As Short
    Public dplanes_lastx As Double, dplanes_lasty As Double

    Public tabh As Double
    Public tabw As Double
    Public tabX As Double
    Public tabY As Double
    ''' <summary>
    ''' ewgrid_first is declared As Object while the other two fields on this line are Short. It can
    ''' still hold 0 or 1, but comparisons on it go through late binding.
    ''' </summary>
    Public ewplanesfirst As Short, ewgrid_first As Object, Trianglfirst As Short
    Public totalonly As Boolean
    'for ewgen
    Public ewgenfirst As Short
    Public volarea As volareatype
    Public econtours_first
    Public d3_first
    Public tabl() As String, tablc As Short

    Public SimUnitsFactor As Single

    Public PresenceCAR As Boolean
    Public PresenceLOL As Boolean
    'for disaz
    Public angleunits As Short
    Public disazfirst As Short
    Public da_fcx As Double, da_fcy As Double

    Public da_ecx As Double, da_ecy As Double
    'for disan
    Public disanfirst As Short
    Public da_fx As Double
    Public da_fy As Double
    Public da_zx As Double
    Public da_zy As Double
    Public da_x() As Double
    Public da_y() As Double
    Public da_h() As Single
    'for dislin
    Public dis_lastx As Double, dis_lasty As Double
    Public dis_x() As Double
    Public dis_y() As Double

    Public loclinfirst As Short
    Public ll_fcx As Double, ll_fcy As Double
    Public ll_ecx As Double, ll_ecy As Double
    Public loccirfirst As Short
    Public lc_cx As Double, lc_cy As Double
    Public lc_fx As Double, lc_fy As Double
    Public la_fx As Double, la_fy As Double
    Public locangfirst As Short
    Public ln_fx As Double, ln_fy As Double
    Public ln_tx As Double, ln_ty As Double
    Public intllfirst As Short
    Public ll_p1x As Double, ll_p1y As Double
    Public ll_p2x As Double, ll_p2y As Double
    Public ll_p3x As Double, ll_p3y As Double
    Public ll_p4x As Double, ll_p4y As Double

    Public intlafirst As Short
    Public la_cpx As Double, la_cpy As Double
    Public la_fpx As Double, la_fpy As Double
    Public la_tpx As Double, la_tpy As Double
    Public intaafirst As Short
    Public aa_cp1x As Double, aa_cp1y As Double
    Public aa_cp2x As Double, aa_cp2y As Double
    Public area_lastx As Double, area_lasty As Double
    Public area_x() As Double
    Public area_y() As Double
    Public comparfirst As Short
    Public cp_p1x As Double, cp_p1y As Double
    Public cp_p2x As Double, cp_p2y As Double
    Public arcsegfirst As Short
    Public as_fpx As Double, as_fpy As Double
    Public as_tpx As Double, as_tpy As Double


    'for offset of a line
    Public offsetfirst As Short
    Public os_fpx As Double, os_fpy As Double
    Public os_tpx As Double, os_tpy As Double
    Public os_opx As Double, os_opy As Double

    Public tangentsfirst As Short
    Public tn_cpx As Double, tn_cpy As Double
    Public tn_opx As Double, tn_opy As Double

    Public arcfirst As Short
    Public arc_p1x As Double, arc_p1y As Double
    Public arc_p2x As Double, arc_p2y As Double
    Public arc_p3x As Double, arc_p3y As Double

    Public pcon_lastx As Double, pcon_lasty As Double
    Public pcon_x() As Double
    Public pcon_y() As Double
    Public arc2first As Short
    Public a2_fx As Double, a2_fy As Double
    Public a2_tx As Double, a2_ty As Double
    Public cancel_flag As Boolean, load_cancel_flag As Boolean, LastDisName As Single
    Public tbreak() As breakline_type
    Public tbreaknum As Integer
    Public tbreak_lastx As Double, tbreak_lasty As Double
    Public currbreak As breakline_type
    Public dclipcount As Short

    Public dclipboard() As String
    Public tmovefirst As Short, tmovenumber As Short
    Public tmovex As Double, tmovey As Double
    Public tmovex1 As Double, tmovey1 As Double
    Public tmovex2 As Double, tmovey2 As Double
    Public dmovefirst As Short, dmovenumber As Short
    Public dmovex As Double, dmovey As Double
    Public dmovex1 As Double, dmovey1 As Double
    Public dmovex2 As Double, dmovey2 As Double

    Public d3win As DXFINVB.LogRECT
    Public transformfirst As Short
    Public printingfirst
    Public capa_x() As Double, capa_y() As Double, capalast As Short
    Public slopestring As String
    Public printframe As Short 'boolean
    Public autofit As Short
    Public sectanychange As Boolean
    Public d3viewanychange As Boolean
    Public zoomsf As Short
    Public zoomse As Short
    Public twfirst As Short
    Public tw_ecx As Double, tw_fcx As Double
    Public tw_fcy As Double, tw_ecy As Double
    Public dwfirst As Short
    Public dw_ecx As Double, dw_fcx As Double
    Public dw_fcy As Double, dw_ecy As Double
    Public dynamicfirst As Short
    Public dynamicfactor As Single
    Public dynamicx1 As Double, dynamicy1 As Double
    Public dynamicx2 As Double, dynamicy2 As Double
    Public dont_count_press As Boolean
    Public tundoc As Integer, dundoc As Integer, disundoc As Integer
    Public whatcount As Short
    Public nameslist() As String
    Public NamesCount As Integer
    Public last_ip As Short
    Public ip_s() As Ipcoor
    Public dcuurcl As Ipcoor
    Public d_ip_lastx As Double, d_ip_lasty As Double
    Public d_ip_lastx2 As Double, d_ip_lasty2 As Double
    Public swidth As Single, sheight As Single, sTwipsX As Single, sTwipsY As Single
    Public framefirst As Short
    Public statussender As Short
    Public globalcounter As Integer, globalauto As Short
    Public Heightsfirst As Short, Eheightsfirst As Short
    Public slp_lastx As Double, slp_lasty As Double
    Public slp_x() As Double, slp_y() As Double, slp_h() As Single

    ''' <summary>
    ''' Report codes are plain Short constants rather than an Enum, so nothing checks that they are
    ''' used correctly. They cover 0 to 26 without gaps but are declared out of order (17, 18 and 20
    ''' come after 23 and 19). Each must stay distinct to be told apart.
    ''' </summary>
    Public Const Geom_report As Short = 0
    Public Const Distomat_report As Short = 1
    Public Const Distance_angle As Short = 2
    Public Const Traverse_report As Short = 3
    Public Const Along_report As Short = 4
    Public Const Poles_report As Short = 5
    Public Const Ewg_report As Short = 6
    Public Const Rsv_report As Short = 7
    Public Const Tri_report As Short = 8
    Public Const Ple_reprot As Short = 9
    Public Const RoadPort_report As Short = 10
    Public Const RoadEarthWorks_report As Short = 11
    Public Const Pipes_report As Short = 12
    ''' <summary>
    ''' The pipe sub-report codes append a digit to Pipes_report's 12, giving 121 to 124 and 126.
    ''' This keeps them clear of the top-level codes 0 to 26.
    ''' </summary>
    Public Const Pipes_Sub_Manholes As Short = 121
    Public Const Pipes_Sub_Quantities As Short = 122
    Public Const Pipes_Sub_Pipes As Short = 123
    Public Const Pipes_Sub_Detailed As Short = 124
    Public Const Pipes_Sub_Culvert As Short = 126
    Public Const Road2_report As Short = 13
    Public Const RoadGeom_report As Short = 14
    Public Const Walls_report As Short = 15
    Public Const Dikur_report As Short = 16
    Public Const Dlanes_report As Short = 19
    Public Const AllRoadEarthWorks_report As Short = 21
    Public Const TopoCoordinates_Report As Short = 22
    Public Const DesignBreaklines_Report As Short = 23
    Public Const Pipe_AirValve_Report As Short = 17
    Public Const Pipe_SumAirValve_Report As Short = 18
    Public Const RoadbyRoad_report As Short = 20
    Public Const Visibility_report As Short = 24
    Public Const Roads_Lots_Report As Short = 25
    Public Const Culverts_Report As Short = 26

    ''' <summary>
    ''' Network kind codes share numbers with the report codes, so 2 means Water_Supply here but
    ''' Distance_angle as a report. A value is meaningful only in the context that expects it.
    ''' </summary>
    Public Const Sewage As Short = 0
    Public Const Drainage As Short = 1
    Public Const Water_Supply As Short = 2
    Public Const Cables As Short = 3

    Public tca_lastx As Double, tca_lasty As Double
    Public tca_x() As Double, tca_y() As Double
    Public dca_lastx As Double, dca_lasty As Double
    Public dca_x() As Double, dca_y() As Double
    Public sectSpick As Short
    Public sectSx As Single, sectSy As Single
    Public exlabels() As labeles
    Public exl As Short, exlfirst As Short
    Public delabels() As labeles
    Public del As Short, delfirst As Short
    Public lloc As Single
    Public d0
    ''' <summary>
    ''' Raw-data format codes run from 0 to 11. A Short left at its default value of 0 equals
    ''' STANDART_ASCII.
    ''' </summary>
    Public Const STANDART_ASCII As Short = 0
    Public Const GEODIMETER As Short = 1
    Public Const PENTAX_SC5 As Short = 2
    Public Const PENTAX_SC5_2 As Short = 3
    Public Const PENTAX_DC1Z As Short = 4
    Public Const Topcon_210 As Short = 5
    Public Const Topcon_FC5 As Short = 6
    Public Const HP_48 As Short = 7
    Public Const TOPCON700DAT As Short = 8
    Public Const Topcon_2102 As Short = 9
    Public Const NTS660 As Short = 10
    Public Const NTS300 As Short = 11
    ''' <summary>
    ''' The language field declared among these codes starts at 0, which equals ENGLISH_LANG, until
    ''' code assigns it.
    ''' </summary>
    Public Const ENGLISH_LANG As Short = 0
    Public Const HEBREW_LANG As Short = 1
    Public Const PORTUGUESE_LANG As Short = 2
    Public language As Short
    Public Const SPANISH_LANG As Short = 3
    Public Const IndexEnglish As Short = 100
    Public Const IndexSpanish As Short = 1000
    Public IndexForResource As Integer
    Public nodisplay As Boolean
    Public ewborders As bordertype
    Public grid_lastx As Double, grid_lasty As Double
    Public gB() As border_type

    Public cgb As border_type
    Public gbnum As Short
    Public contoursExtents As DXFINVB.LogRECT
    ''' <summary>
    ''' Both names are Boolean, because the As clause covers the whole list, and both start False.
    ''' </summary>
    Public gWASBLOCK, gSEEKCODE As Boolean
    Public gCOD As String
    Public gAngle As Short
    Public a14 As Boolean
    Public acadAppPS
    Public acadDoc
    Public CADFound As Boolean
    'Libraries
    Public ICAD

    'new parameters

    Public gchange As Boolean
    Public trav As Short
    Public ip_lastx As Double, ip_lasty As Double
    Public ip_lastx2 As Double, ip_lasty2 As Double
    Public ip_lastx3 As Double, ip_lasty3 As Double
    Public arc3first As Short
    Public ewgridfirst As Short
    Public AlongR As Short
    Public GeoR As Short
    Public AppPath As String
    Public RoadVer As Boolean       'Sim land
    Public GasVer As Boolean       'Sim Gas
    Public AcadVersion As Boolean
    Public BricscadVersion As Boolean
    Public ZwcadVersion As Boolean
    Public PipeVer As Boolean        'Pipes Virsion
    Public LiteVer As Boolean       'Lite Version
    Public Pipe1Ver As Boolean       'Pipes Single Virsion

    Public TrialFullVersion As Boolean 'This flag can be used to provide a workaround
    'for trial version that has the same code
    '     ( trial version differ from paid version only by license settings)
    Public SimLicPath As String
    Public CivilLicenseFile As LicProtector.LicProtectorDLL510
    Public CivilLicensePath As String
    Public gBlockProgress As Boolean    'to prevent more than one reading Civil3D project during an instance

    Public gPipesPrintSect As Boolean   'paint scetion pipes
    Public FlagFirst As Boolean         'first use for restore windows position
    Public CellEmpty As Boolean
    Public Reservoirs As Boolean
    'paint dimensions (distance,angles,area)
    Public dimaFlag As Boolean
    Public CreateFLD As Boolean   'fld file
    Public Ecolor As Single
    Public Dcolor As Single
    Public Scolor As Single
    Public Acolor As Single

    'when we run Circle command, an insert program doesn't zoom to polygon
    Public InsideCircle As Boolean
    Public AppendPhotogeom As Boolean
    Public TrialVersion As Boolean
    Public TrialVersionSurvey As Boolean  ' a version for reading raw data only

    'Titles
    Public DalmezaStyle As Boolean
    Public LongWorkTime As Integer
    Public AcadHandler As Integer
    Public AcadPipelinesHandler As Integer

    Public Pipe_Report_Name As String

    Public blGetAutoCAD As Boolean

    'For Load Menu From Excel AlreVan User Guide via Simulate_Road Menu
    'and missing menues in Simulate_Gas
    ' .... only if SBS.xml file exists in AlreVan location
    Public SimulateMenu As Boolean
    Public SimulateMenuInCivil3D As Boolean

    '*****Controls coming from JALVANIXDoc*****
    Public ControlFile As XtremeCommandBars.CommandBarPopup
    Public ControlView As XtremeCommandBars.CommandBarPopup
    Public ControlViewToolBar As XtremeCommandBars.CommandBarPopup
    Public ControlTopo As XtremeCommandBars.CommandBarPopup
    Public ControlDesign As XtremeCommandBars.CommandBarPopup
    Public ControlEarthworks As XtremeCommandBars.CommandBarPopup
    Public ControlGeneral As XtremeCommandBars.CommandBarPopup
    Public ControlRoads As XtremeCommandBars.CommandBarPopup
    Public ControlCivilJunctions As XtremeCommandBars.CommandBarPopup
    Public ControlWalls As XtremeCommandBars.CommandBarPopup
    Public ControlPipelines As XtremeCommandBars.CommandBarPopup
    Public ControlGeomenry As XtremeCommandBars.CommandBarPopup
    Public ControlHelp As XtremeCommandBars.CommandBarPopup
    Public Control3DAct As XtremeCommandBars.CommandBarPopup
    Public ControlLicense As XtremeCommandBars.CommandBarPopup

    '*****Standard Simulate parameters*****
    'Window ,Dynamic , Zoom to Point
    Public standWindow As Boolean
    Public standDynamic As Boolean
    Public standFocus As Boolean
    Public standPan As Boolean

    Public ewPickHeight As Boolean
    Public ewXcoor As Double
    Public ewYcoor As Double

    Public FcX As Double
    Public FcY As Double
    Public ECX As Double
    Public ECY As Double
    Public contFcX As Double
    Public contFcY As Double
    Public contEcX As Double
    Public contEcY As Double
    Public Check_Filtering_UI As Boolean
    Public chkNamesSt As Short
    Public chkPlaneNameSt As Short
    Public chkHeightsSt As Short
    Public optNameType1St As Boolean
    Public optNameType2St As Boolean
    Public Htype1St As Boolean
    Public Htype2St As Boolean
    Public txtRadiusSt As String
    Public txtZreadiusSt As String
    Public lstNamesSt As String
    Public lstPlaneNameSt As String
    Public lstHeightsSt As String
    Public chk_ReducePolyPointsSt As Short
    Public txtPolyMinDistanceSt As String
    Public Filtering_Show As Boolean
    Public Menu_Options_Selected As Short
    ''' <summary>
    ''' Pane references start as Nothing like the command bars above. The Integer handle fields
    ''' after them start at 0.
    ''' </summary>
    Public PanesBottom As XtremeDockingPane.Pane
    Public PanesRight As XtremeDockingPane.Pane
    Public PanesLeft As XtremeDockingPane.Pane
    Public PanesRightFilt As XtremeDockingPane.Pane
    Public PanesRightStructure As XtremeDockingPane.Pane
    Public PanesRightFiltOptions As XtremeDockingPane.Pane
    Public PanesRightPlaneSlope As XtremeDockingPane.Pane
    Public PanesRightSelectRoads As XtremeDockingPane.Pane
    Public PanesRightJunct As XtremeDockingPane.Pane
    Public GlobalPanesHandleFilt As Integer
    Public GlobalPanesHandle As Integer
    Public GlobalPanesLeftHandle As Integer
    Public GlobalPanesHandleBottom As Integer
    ''' <summary>
    ''' One shared reference per window. A form stored here stays reachable, with its state, until
    ''' the field is set to Nothing or replaced. A field never assigned is Nothing.
    ''' </summary>
    Public surfaceFrm As TopographySurface_frm
    Public Tcontours As TcontoursA
    Public Tplanes As TplanesA
    Public Tbreakline As TbreaklineA
    Public Codes As CodesA
    Public DContours As DcontoursA
    Public dplanes As DplanesA
    Public DplanesSlope As DplanesSlopeA
    Public Tsect As TsectA
    Public D3view As D3viewA
    Public exportToIfc As ExportToIfc_frm
    Public Ewgen As EwgenA
    Public Triangles As TrianglesA
    Public Ewplanes As EwplanesA
    Public Ewgrid As EwgridA
    Public Econtours As EcontoursA
    Public Bordcora As BordcoraA
    Public FrmBorMaker As FrmBorMakerA
    Public Capa As CapaA
    Public Pparam As PparamA
    Public EditFilt As EditFiltA
    Public EditFiltOptions As EditFiltOptionsA
    Public EditCenter As EditCenterA
    Public center As CenterA
    Public RStaComp As RStaCompA
    Public RoadRbt As RoadEarthworks_frm
    Public RoadsVAList As VerticalAlignmentListA
    Public Longtdu As VerticalAlignmentBottomA
    Public WallsList As WallsListA
    Public WallHorz As WallHorzA
    Public WallQuant As WallQuantA
    Public Pipes_list As PipesList_frm
    Public Pipes_horizontal As Pipes_horizontalA
    Public Pipes_crossings As Pipes_crossingsA
    Public Pipes_reports As Pipes_reportsA
    Public Comarea As comareaA
    Public Loccir As LoccirA
    Public Arc21 As Arc21A
    Public Arc3 As Arc3A
    Public arc As ArcA
    Public Arcseg As ArcsegA
    Public Condis As CondisA
    Public Transform As TransformA
    Public Disan As DisanA
    Public Disaz As DisazA
    Public Arcarc As ArcarcA
    Public A2d As A2dA
    Public Angles3 As Angles3A
    Public Linarc As LinarcA
    Public Linlin As LinlinA
    Public Loclin As LoclinA
    Public Locazi As LocaziA
    Public Locang As LocangA
    Public poffset As PoffsetA
    Public par As ParA
    Public Tangents As TangentsA
    Public Gparam As GparamA
    Public message As MessageForm
    Public frmOptions As Options

    'Angels of Highway
    Public Const ID_FILE_NEW As Short = 100
    Public Const ID_FILE_OPEN As Short = 101
    Public Const ID_FILE_PROTOTYPE As Short = 106
    Public Const ID_FILE_SAVE As Short = 102
    Public Const ID_FILE_SAVE_AS As Short = 103
    Public Const ID_FILE_DELETE As Short = 104
    Public Const ID_FILE_ADD_TO_ZIP As Short = 105
    Public Const ID_FILE_EXTRACT_FROM_ZIP As Short = 108
    Public Const ID_FILE_CONFIGURATION As Short = 113
    Public Const ID_LAYERSSETTINGS As Short = 114
    Public Const ID_FILE_RESTORE As Short = 137
    ''' <summary>
    ''' The recent-file IDs sit apart from the hundreds scheme, with RECENTn equal to n.
    ''' </summary>
    Public Const ID_FILE_RECENT1 As Short = 1
    Public Const ID_FILE_RECENT2 As Short = 2
    Public Const ID_FILE_RECENT3 As Short = 3
    Public Const ID_FILE_RECENT4 As Short = 4
    Public Const ID_FILE_EXIT As Short = 116
    Public Const ID_REFRESH_ALL As Short = 117
    Public Const ID_REFRESH As Short = 118
    Public Const ID_PICK_HEIGHT As Short = 119
    Public Const ID_EXTRACT As Short = 127
    Public Const ID_ROADSLIST As Short = 128
    Public Const ID_EXPORT As Short = 130
    Public Const ID_REVERSE As Short = 131
    Public Const ID_REVERSE_BY_LAYER As Short = 132
    Public Const ID_REVERSE_BY_LINE As Short = 133
    Public Const ID_File_COLLABORATE As Short = 134
    Public Const ID_FILE_EXPORT_TO_IFC As Short = 135
    Public Const ID_FILE_EXPORT_TO_LANDXML As Short = 136
    Public Const ID_FILE_IMPORT As Short = 138

    Public Const ID_VIEW_TOOLBAR_STANDARD As Short = 200
    Public Const ID_VIEW_TOOLBAR_H_ALIGNMENT As Short = 203
    Public Const ID_VIEW_RESTORE_LAYOUT As Short = 202

    Public Const ID_TOPOGRAPHY_COORDINATES As Short = 300
    Public Const ID_TOPOGRAPHY_CONTOURS As Short = 301
    Public Const ID_TOPOGRAPHY_PLANES As Short = 302
    Public Const ID_TOPOGRAPHY_LINES As Short = 303
    Public Const ID_TOPOGRAPHY_CODES As Short = 304
    Public Const ID_DESIGN_COORDINATES As Short = 400
    Public Const ID_DESIGN_CONTOURS As Short = 401
    Public Const ID_DESIGN_PLANES As Short = 402
    Public Const ID_DESIGN_LINES As Short = 403
    Public Const ID_DESIGN_SECTION As Short = 404
    Public Const ID_DESIGN_3D_VIEW As Short = 405

    Public Const ID_EARTHWORKS_GENERAL As Short = 500
    Public Const ID_EARTHWORKS_TRIANGLES As Short = 501
    Public Const ID_EARTHWORKS_TOPO_PLANES As Short = 502
    Public Const ID_EARTHWORKS_DESIGN_PLANES As Short = 503
    Public Const ID_EARTHWORKS_GRID As Short = 504
    Public Const ID_EARTHWORKS_CONTOURS As Short = 505
    Public Const ID_GENERAL_CAPTION As Short = 600
    Public Const ID_GENERAL_COORDINATES_FRAME As Short = 601
    Public Const ID_GENERAL_FRAME_MAKER As Short = 602
    Public Const ID_GENERAL_RESERVOIR As Short = 603
    Public Const ID_GENERAL_PROJECT_PARAMETERS As Short = 604
    Public Const ID_GENERAL_FILTERING As Short = 605
    Public Const ID_GENERAL_POLES_COMPUTATIONS As Short = 606

    Public Const ID_ROADS_ROADS_LIST As Short = 700
    Public Const ID_ROADS_HORIZONTAL_ALIGNMENT As Short = 701
    Public Const ID_ROADS_COORDINATES_COMPUTATIONS As Short = 702
    Public Const ID_ROADS_VERTICAL_ALIGNMENT As Short = 703
    Public Const ID_ROADS_CROSS_SECTIONS As Short = 704
    Public Const ID_ROADS_EARTHWORKS As Short = 705
    Public Const ID_ROADS_EXTRACT As Short = 706
    Public Const ID_ROADS_ROAD3DVIEW As Short = 707
    Public Const ID_ROADS_HORIZONTAL_ALIGNMENT_SEGMENTS As Short = 708
    Public Const ID_ROADS_SEGMENTS_LINE As Short = 709
    Public Const ID_ROADS_SEGMENTS_LINE_LINE_CURVES As Short = 710
    Public Const ID_ROADS_SEGMENTS_LINE_LINE_RECURVES As Short = 711
    Public Const ID_ROADS_SEGMENTS_LINE_ARC_LINE_FITCLOTO As Short = 712
    Public Const ID_ROADS_SEGMENTS_LINE_LINE_FITCLOTO_r As Short = 713
    Public Const ID_ROADS_SEGMENTS_LINE_LINE_FITCLOTO_l As Short = 714
    Public Const ID_ROADS_SEGMENTS_LINE_LINE_FITRECLOTO As Short = 715
    Public Const ID_ROADS_SEGMENTS_ARC_ARC_FITTANGENT As Short = 716
    Public Const ID_ROADS_SEGMENTS_ARC_ARC_FITTANGENT2 As Short = 717
    Public Const ID_ROADS_SEGMENTS_LINE_ARC_LINE_FITRECLOTO As Short = 718
    Public Const ID_ROADS_SEGMENTS_ARC_POINT_FITTANGENT As Short = 719
    Public Const ID_ROADS_SEGMENTS_BUILD_CENTERLINE As Short = 720
    Public Const ID_ROADS_SEGMENTS_LINEEDGE_LINE_FITARC As Short = 721
    Public Const ID_ROADS_SEGMENTS_LINEEDGE_POINT_FITARC As Short = 722
    Public Const ID_ROADS_SEGMENTS_LINEEDGE_RADUIS_FITARC As Short = 723
    Public Const ID_ROADS_SEGMENTS_ARC_ARC_FITCLOTO As Short = 724
    Public Const ID_ROADS_JUNCTIONS As Short = 725
    Public Const ID_ROADS_VISIBILITY As Short = 726
    Public Const ID_ROADS_BRIDGES As Short = 727
    Public Const ID_ROADS_BRIDGES_LIST As Short = 728
    Public Const ID_ROADS_BRIDGE_ALIGNMENT As Short = 729
    Public Const ID_ROADS_BRIDGES_TONNELS As Short = 730
    Public Const ID_ROADS_LOTS As Short = 731
    Public Const ID_ROADS_SEGMENTS_LINE_ARC_FITCLOTO As Short = 732
    Public Const ID_ROADS_SEGMENTS_CONNECT_ARC As Short = 733
    Public Const ID_ROADS_CULVERTS As Short = 734


    Public Const ID_CIVIL_JUCTIONS As Short = 760
    Public Const ID_CIVIL_JUCTIONS_DEFINITION As Short = 761
    Public Const ID_CIVIL_JUCTIONS_TYPICAL As Short = 762
    Public Const ID_CIVIL_JUCTIONS_ISLANDS As Short = 763
    Public Const ID_CIVIL_JUCTIONS_REPORTS As Short = 764

    Public Const ID_WALLS_WALLS_LIST As Short = 800
    Public Const ID_WALLS_HORIZONTAL_ALIGNMENT As Short = 801
    Public Const ID_WALLS_VERTICAL_ALIGNMENT As Short = 802
    Public Const ID_WALLS_DIMENSIONS As Short = 803
    Public Const ID_WALLS_QUANTITIES As Short = 804
    Public Const ID_PIPELINES_PIPELINES_LIST As Short = 900
    Public Const ID_PIPELINES_LAYOUT As Short = 901
    Public Const ID_PIPELINES_CROSSINGS As Short = 902
    Public Const ID_PIPELINES_SECTIONS As Short = 903
    Public Const ID_PIPELINES_REPORTS As Short = 904
    Public Const ID_GEOMETRY_DISTOMATS_DATA As Short = 1000
    Public Const ID_GEOMETRY_AREA As Short = 1001
    Public Const ID_GEOMETRY_ARC_CENTER_1_POINT As Short = 1002
    Public Const ID_GEOMETRY_ARC_2_POINTS As Short = 1003
    Public Const ID_GEOMETRY_ARC_3_POINTS As Short = 1004
    Public Const ID_GEOMETRY_ARC_3_OUTSIDE_POINTS As Short = 1005
    Public Const ID_GEOMETRY_ARC_SEGMENT As Short = 1006
    Public Const ID_GEOMETRY_CONTINUOUS_DISTANCE As Short = 1007
    Public Const ID_GEOMETRY_COORDINATES_TRANSFORMATION As Short = 1008
    Public Const ID_GEOMETRY_DISTANCE_AND_ANGLE As Short = 1009
    Public Const ID_GEOMETRY_DISTANCE_AND_AZIMUTH As Short = 1010
    Public Const ID_GEOMETRY_INTERSECTION_2_DISTANCES As Short = 1011
    Public Const ID_GEOMETRY_INTERSECTION_2_ANGLES_DISTANCE As Short = 1012
    Public Const ID_GEOMETRY_INTERSECTION_3_ANGLES As Short = 1013
    Public Const ID_GEOMETRY_INTERSECTION_LINE_ARC As Short = 1014
    Public Const ID_GEOMETRY_INTERSECTION_LINE_LINE As Short = 1015
    Public Const ID_GEOMETRY_LOCATE_POINT_ON_LINE As Short = 1016
    Public Const ID_GEOMETRY_LOCATE_POINT_BY_AZIMUTH As Short = 1017
    Public Const ID_GEOMETRY_LOCATE_POINT_BY_ANGLE As Short = 1018
    Public Const ID_GEOMETRY_OFFSET_ON_LINE As Short = 1019
    Public Const ID_GEOMETRY_PARALLEL_LINES As Short = 1020
    Public Const ID_GEOMETRY_TANGENTS As Short = 1021
    Public Const ID_GEOMETRY_GEOMETRY_PARAMETERS As Short = 1022
    Public Const ID_GEOMETRY_OFFSET_FROM_POINT As Short = 1023
    Public Const ID_GEOMETRY_OFFSET_INTERSECTION As Short = 1024
    Public Const ID_GEOMETRY_DIST_OFFSET_AZIMUTH As Short = 1025
    Public Const ID_GEOMETRY_AZIMUTH_DIST_INTERSECTION As Short = 1026
    Public Const ID_GEOMETRY_LADDER_TABLE As Short = 1027
    Public Const ID_GEOMETRY_INTERSECTIONS As Short = 1028
    Public Const ID_GEOMETRY_ARCS As Short = 1029
    Public Const ID_GEOMETRY_LOCATE As Short = 1030
    Public Const ID_GEOMETRY_DISTANCES As Short = 1031
    ''' <summary>
    ''' Short holds values up to 32767, so 10311 fits. It extends ID_GEOMETRY_DISTANCES (1031) with
    ''' one more digit instead of taking 1032, which no constant here uses.
    ''' </summary>
    Public Const ID_GEOMETRY_DIST_OFFS_2_POINTS As Short = 10311

    Public Const ID_HELP_TUTORIALS As Short = 1101
    Public Const ID_HELP_ABOUT As Short = 1102
    Public Const ID_HELP_INSTALL_GUIDE As Short = 1103
    Public Const ID_HELP_INSTALL_PROCESS As Short = 1104

    Public Const ID_HELP_NEWSLETTER As Short = 1105
    Public Const ID_HELP_FAQ As Short = 1106
    Public Const ID_HELP_MANUAL_USER_GUIDE As Short = 1107

    ''' <summary>
    ''' Within the 1200s, the _long commands use 1201 to 1205 and the _pipe commands use 1231 to
    ''' 1233.
    ''' </summary>
    Public Const ID_GENERAL_Saveproject_long As Short = 1201
    Public Const ID_GENERAL_Dxfout_long As Short = 1202
    Public Const ID_GENERAL_Frames_long As Short = 1203
    Public Const ID_GENERAL_Zoomextents_long As Short = 1205
    Public Const ID_GENERAL_Saveproject_pipe As Short = 1231
    Public Const ID_GENERAL_Print_pipe As Short = 1232
    Public Const ID_GENERAL_Dxfout_pipe As Short = 1233

    Public Const ID_LICENSE_SETTINGS As Short = 1600
    Public Const ID_LICENSE_HELP As Short = 1601
    Public Const ID_WALLS_VERTICAL_DXF As Short = 1500             ' for DXF Vert Profile
    Public Const ID_WALLS_VERTICAL_EXIST As Short = 1501             ' for Exist Vert Profile
    Public Const ID_WALLS_VERTICAL_DESIGN As Short = 1502             ' for Design Vert Profile
    Public Const ID_WALLS_VERTICAL_WALLLEV As Short = 1503             ' for Gound Floor Level Vert 
    Public Const ID_WALLS_VERTICAL_ROADLEV As Short = 1504             ' for Road Gradien Level Vert 

    '*****Graphic Entities*****
    Public gEraseplane As Boolean

    Public AcadLoadFlag As Boolean     'True if Autocad was loaded successfuly

    Public CrossFontName As Short      '0 - Arial, 1 - Arial Unicode MS

    Public RoadsLayer As Short

    Public LayersNum As Short

    'This variable holds the information about cancel event in w_vertalig form ('doit' sub)
    'For this reason GCAD3 does npt run in 'Alignment Column After Call Exit" macro,
    'that is necessary to reopen Windows document that was closed by simulate program
    Public ExitFromVerAlig As Boolean

    Public DegreesDistomat As Short     '0 for 360 degrees sces (ISR)
    Public DecimalComma As Boolean  'point set as a decimate separator to support C++ government requirments

    Public CountTrianglesPlanes As Short

    'Replacement of collection
    Public ObjptrSurface() As SurfaceModel
    ''' <summary>
    ''' These handles are Integer, the same type as the ObjPtr the DLL3 calls take, and start at 0
    ''' until assigned.
    ''' </summary>
    Public ObjptrTopo As Integer
    Public ObjptrDesign As Integer
    Public ObjptrTemp As Integer

    Public ObjptrRoad As Integer
    Public ObjptrPlanes As Integer

    Public ObjectRoadPoints As RoadsPoints

    Public RoadHorLandXML As Boolean 'True - applayed differents planimetries precisions, False - Metric (Cm)

    'from include file dxflayer.h in AutoCAD
    Public Const vicSelectionSetAll As Short = 11
    Public Const vicActiveViewport As Short = 0
    Public Const vicAllViewports As Short = 1
    Public Const vicNoRestrictions As Short = 128
    Public Const vicNoZero As Short = 2
    Public Const vicOsnapPoint As Short = 4096
    Public Const vicSelectionSetInsideWindow As Short = 8

    Public Civil3DVersion As Boolean
    Public AcadDocFullName As String
    Public Civil3DFirst As Boolean
    Public XMLFileName As String
    Public oldpath As String
    Public Civil3D_OnlyUpdate As Boolean
    Public g_DefaultStartupProject As String         ' Default Project to be loaded at startup
    Public g_bStartingApplication As Boolean         ' During starting process need to check if is First time for Civil3D
    Public AppVerName As String

    Public AppVerEnum As Short  'for AutocadTryToConnect
    Public GlobalIDSimProcess As Integer  'Global Process ID for Simulate
    Public OpenSimSubItem As XtremeCommandBars.CommandBarButton

    ' Temporary copy of the project files
    Public SimToolsSubItem As XtremeCommandBars.CommandBarButton
    Public TempCivil3DProjectPath As String
    ''' <summary>
    ''' Fixed style names. Anything that looks a style up by name must use exactly this text.
    ''' </summary>
    Public Const AlreVanStyleName As String = "ALREVANMAIN"
    Public Const AlreVanTablesStyleName As String = "ALREVANTABLESSTYLE"
    Public Const MavatHebStyleName As String = "MAVAT_HebTXT"
    Public SurfaceCount As Short  'Add For Multy Surfaces in C3D 21.04.2014
    Public SurfaceNamesByPriority() As String

    ''' <summary>
    ''' The explicit values keep Topo at 0 and Design at 1 even if the members are reordered, so a
    ''' stored or compared number keeps its meaning.
    ''' </summary>
    Public Enum FileGroup
        Topo = 0
        Design = 1
    End Enum


    Public currentFilterType As GlobalEnums.FilterType 'just temporary implemantation

    ' VitrualX Machine
    Public loader As Short
    Public subloader As Short

End Module
