''' <summary>
''' Holds the settings read from an INI file and from the profile files it lists. Load must succeed
''' before write or ReloadCodes is used, because it fills KeyCodes and sets the file name that write
''' saves to.
''' </summary>
Public Class SettingClass
	Public ButtonD_setting As Integer
	Public ButtonA_setting As Integer
	Public ButtonB_setting As Integer
	Public ButtonC_setting As Integer
       Public AtsConfirm_setting As Integer
	Public version As String
       ''' <summary>
       ''' Built with 8 and 5, which match the brake-notch and power-notch loop bounds in Load and
       ''' ReloadCodes.
       ''' </summary>
       Public NotchCode As New MasconKey(8, 5)
#Region "Key Code"
       ''' <summary>
       ''' Each key-code array has indices 0 to 2 and is indexed by KEYDOWN (1) or KEYUP (2), so
       ''' element 0 is never used.
       ''' </summary>
       Private KeyCode_ButtonD(2) As Byte
       Private KeyCode_ButtonA(2) As Byte
       Private KeyCode_ButtonB(2) As Byte
       Private KeyCode_ButtonC(2) As Byte
       ''' <summary>
       ''' The first index is a direction from JUJI_UP to JUJI_RIGHT (1 to 4), and the second is
       ''' KEYDOWN or KEYUP.
       ''' </summary>
       Public KeyCode_juji(4, 2) As Byte
       Public KeyCode_Select(2) As Byte
       Public KeyCode_Start(2) As Byte
       Public KeyCode_ATS(2) As Byte
       Public Const KEYDOWN As Integer = 1
       Public Const KEYUP As Integer = 2
       Public Const JUJI_UP As Integer = 1
       Public Const JUJI_DOWN As Integer = 2
       Public Const JUJI_LEFT As Integer = 3
       Public Const JUJI_RIGHT As Integer = 4

       ''' <summary>
       ''' Sets the key-up code of each button to 0. ReloadCodes later fills only the key-down
       ''' slots.
       ''' </summary>
       Public Sub New()
           KeyCode_ButtonA(KEYUP) = 0
           KeyCode_ButtonB(KEYUP) = 0
           KeyCode_ButtonC(KEYUP) = 0
           KeyCode_ButtonD(KEYUP) = 0
           KeyCode_ATS(KEYUP) = 0
           KeyCode_Select(KEYUP) = 0
           KeyCode_Start(KEYUP) = 0
       End Sub
       ''' <summary>
       ''' Because this is the default property, settings(SettingClass.KEYDOWN) returns the button D
       ''' code. An index outside 0 to 2 throws IndexOutOfRangeException.
       ''' </summary>
       Default Public ReadOnly Property ButtonD_Code(ByVal updown As Integer) As Byte
           Get
               Return KeyCode_ButtonD(updown)
           End Get
       End Property

       Public ReadOnly Property ButtonA_code(ByVal updown As Integer) As Byte
           Get
               Return KeyCode_ButtonA(updown)
           End Get
       End Property

       Public ReadOnly Property ButtonB_code(ByVal updown As Integer) As Byte
           Get
               Return KeyCode_ButtonB(updown)
           End Get
       End Property

       Public ReadOnly Property ButtonC_code(ByVal updown As Integer) As Byte
           Get
               Return KeyCode_ButtonC(updown)
           End Get
       End Property

       Public ReadOnly Property AtsConfirm_code(ByVal updown As Integer) As Byte
           Get
               Return KeyCode_ATS(updown)
           End Get
       End Property
#End Region

       Public B8Skip As Boolean
	Public P4ToP5 As Boolean
	Public EBToB8 As Boolean
       Public P5disable As Boolean
       Public writedefault As Boolean

       ''' <summary>
       ''' Rows are profile numbers from 1 to filecount, and columns are the code slots that Load
       ''' fills (1 to 29). Row 0 and column 0 stay zero.
       ''' </summary>
       Public KeyCodes(,) As Byte
       Public titles() As String
       Public selectedprofile As Integer
	Private filecount As Integer
	Private profilefile As String


	Private FileName As String
	''' <summary>
	''' Auto marshals strings as Unicode on Windows NT systems. WritePrivateProfileString below has
	''' no charset, so it is declared as Ansi.
	''' </summary>
	Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileString" _
		(ByVal lpAppName As String, _
		 ByVal lpKeyName As String, _
		 ByVal lpDefault As String, _
		 ByVal lpReturnedString As System.Text.StringBuilder, _
		 ByVal nSize As Integer, _
		 ByVal lpFileName As String) As Integer

	Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" Alias "GetPrivateProfileInt" _
	   (ByVal lpAppName As String, _
		ByVal lpKeyName As String, _
		ByVal nDefault As Integer, _
		ByVal lpFileName As String) As Integer

	Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" _
	   (ByVal lpAppName As String, ByVal lpKeyName As String, _
	  ByVal lpString As String, ByVal lpFileName As String) As Integer

	'セクション名とキー名とデフォルト値と文字列を入れるバッファを指定する。
	'戻り値はコピーした文字数
	Public buffer As New System.Text.StringBuilder(512)
	''' <summary>
	''' This shared buffer is reused by every read, so each value must be copied out before the next
	''' call overwrites it. Values longer than 511 characters come back truncated.
	''' </summary>
	Public Sub Load(ByVal settingFilename As String, ByVal ver As String, ByVal parity As String)
		GetPrivateProfileString("Belvinix.Bvets.MtcInterface", "vers", "default", buffer, 512, settingFilename)
		version = buffer.ToString
           ' The file's version must equal ver exactly. A missing key reads as "default", which
           ' fails the check unless ver is also "default".
           If Not version = ver Then
               Throw New UnvalidVersionException(ver)
           End If

           GetPrivateProfileString("Belvinix.Bvets.MtcInterface", "password", "not", buffer, 512, settingFilename)
           ' Not binds looser than =, so this throws when the password differs from parity or when
           ' the key is missing (default "not"). A parity of "not" is therefore always rejected.
           If Not parity = buffer.ToString Or buffer.ToString = "not" Then
               Throw New UnvalidParityException
           End If

           GetPrivateProfileString("Button Setting", "ButtonC", "0", buffer, 512, settingFilename)
           ' CType throws InvalidCastException if the INI value is not numeric. A missing key
           ' gives 0.
           ButtonC_setting = CType(buffer.ToString, Integer)
           GetPrivateProfileString("Button Setting", "ButtonA", "0", buffer, 512, settingFilename)
           ButtonA_setting = CType(buffer.ToString, Integer)
           GetPrivateProfileString("Button Setting", "ButtonB", "0", buffer, 512, settingFilename)
           ButtonB_setting = CType(buffer.ToString, Integer)
           GetPrivateProfileString("Button Setting", "ButtonD", "0", buffer, 512, settingFilename)
           ButtonD_setting = CType(buffer.ToString, Integer)
           GetPrivateProfileString("Button Setting", "AtsConfirm", "0", buffer, 512, settingFilename)
           AtsConfirm_setting = CType(buffer.ToString, Integer)

           ' If the key is missing, one profile is loaded and profile 1 is selected.
           filecount = GetPrivateProfileInt("Profiles", "filecount", 1, settingFilename)
           selectedprofile = GetPrivateProfileInt("Profiles", "DefaultProfile", 1, settingFilename)
           ' ReDim discards any codes from an earlier Load.
           ReDim KeyCodes(filecount, 30)
           ReDim titles(filecount)
           ' Profiles are numbered from 1, matching the "1", "2", … keys in the Profiles section.
           For i As Integer = 1 To filecount Step 1
               GetPrivateProfileString("Profiles", i.ToString, "Default", buffer, 512, settingFilename)
               ' The profile path is resolved next to the settings file. A missing key gives a
               ' file named "Default" with no extension.
               profilefile = System.IO.Path.GetDirectoryName(settingFilename) & "\" & buffer.ToString
               DebugTrace.Add("Loading", "ProfileName " & profilefile)
               ' With no Title key, the profile file name without its extension is used as the
               ' title.
               GetPrivateProfileString("Summary", "Title", System.IO.Path.GetFileNameWithoutExtension(profilefile), buffer, 512, profilefile)
               titles(i) = buffer.ToString

               GetPrivateProfileString("Code", "EB", "FF", buffer, 512, profilefile)
               ' Every code is read as hexadecimal, and a missing key gives "FF" = 255. Text that
               ' is not hex throws FormatException, and a value above FF throws OverflowException.
               KeyCodes(i, 1) = Convert.ToByte(buffer.ToString, 16)


               '-------------------Settei---------------------

               Dim j As Integer

               For j = 1 To 8 Step 1
                   GetPrivateProfileString("Code", "B" & j.ToString, "FF", buffer, 512, profilefile)
                   ' Brake notches are stored in reverse. For example, B1 goes to column 9, B3 to
                   ' 10 − 3 = 7, and B8 to 2. Columns 1 through 15 therefore run EB, B8…B1, N,
                   ' P1…P5 in order.
                   KeyCodes(i, 10 - j) = Convert.ToByte(buffer.ToString, 16)
               Next


               For j = 1 To 5 Step 1
                   GetPrivateProfileString("Code", "P" & j.ToString, "FF", buffer, 512, profilefile)
                   ' Power notches go in ascending order: P1 to column 11 through P5 to column 15.
                   KeyCodes(i, 10 + j) = Convert.ToByte(buffer.ToString, 16)
               Next


               '-----------------------------------------------
               GetPrivateProfileString("Code", "N", "FF", buffer, 512, profilefile)
               ' Neutral sits in column 10, between B1 (9) and P1 (11).
               KeyCodes(i, 10) = Convert.ToByte(buffer.ToString, 16)


               GetPrivateProfileString("Code", "RevF", "FF", buffer, 512, profilefile)
               ' Reverser positions F, N and B use columns 16, 17 and 18.
               KeyCodes(i, 16) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "RevN", "FF", buffer, 512, profilefile)
               KeyCodes(i, 17) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "RevB", "FF", buffer, 512, profilefile)
               KeyCodes(i, 18) = Convert.ToByte(buffer.ToString, 16)

               '-----------------jibaku-----------------
               GetPrivateProfileString("Code", "ButtonA", "FF", buffer, 512, profilefile)
               ' Columns 19 to 23 hold the key-down codes for buttons A, B, C and D and for
               ' AtsConfirm. ReloadCodes copies them in that order.
               KeyCodes(i, 19) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "ButtonB", "FF", buffer, 512, profilefile)
               KeyCodes(i, 20) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "ButtonC", "FF", buffer, 512, profilefile)
               KeyCodes(i, 21) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "ButtonD", "FF", buffer, 512, profilefile)
               KeyCodes(i, 22) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "AtsConfirm", "FF", buffer, 512, profilefile)
               KeyCodes(i, 23) = Convert.ToByte(buffer.ToString, 16)
               '---------------juji keis---------------
               GetPrivateProfileString("Code", "ButtonUp", "FF", buffer, 512, profilefile)
               ' Columns 24 to 27 hold the cross keys in JUJI_UP to JUJI_RIGHT order.
               KeyCodes(i, 24) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "ButtonDown", "FF", buffer, 512, profilefile)
               KeyCodes(i, 25) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "ButtonLeft", "FF", buffer, 512, profilefile)
               KeyCodes(i, 26) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "ButtonRight", "FF", buffer, 512, profilefile)
               KeyCodes(i, 27) = Convert.ToByte(buffer.ToString, 16)
               '-------------atti-------------------
               GetPrivateProfileString("Code", "Select", "FF", buffer, 512, profilefile)
               ' Columns 28 and 29 hold Select and Start. Column 30 is allocated but never filled.
               KeyCodes(i, 28) = Convert.ToByte(buffer.ToString, 16)
               GetPrivateProfileString("Code", "Start", "FF", buffer, 512, profilefile)
               KeyCodes(i, 29) = Convert.ToByte(buffer.ToString, 16)

           Next
		' The file name is stored only after every read has succeeded, so write cannot target a
		' file whose Load threw.
		FileName = settingFilename
	End Sub

	''' <summary>
	''' Only the five button settings are saved. The profile list, DefaultProfile and the key codes
	''' are left unchanged in the file.
	''' </summary>
	Public Sub write()
           WritePrivateProfileString("Button Setting", "ButtonA", ButtonA_setting.ToString, FileName)
           WritePrivateProfileString("Button Setting", "ButtonB", ButtonB_setting.ToString, FileName)
           WritePrivateProfileString("Button Setting", "ButtonC", ButtonC_setting.ToString, FileName)
           WritePrivateProfileString("Button Setting", "ButtonD", ButtonD_setting.ToString, FileName)
           WritePrivateProfileString("Button Setting", "AtsConfirm", AtsConfirm_setting.ToString, FileName)
       End Sub

       ''' <summary>
       ''' Copies one profile's row of KeyCodes into NotchCode and the key-down arrays. Call it
       ''' after Load and again whenever selectedprofile changes. A value above filecount throws
       ''' IndexOutOfRangeException, while 0 selects the unused all-zero row.
       ''' </summary>
       Public Sub ReloadCodes()
           NotchCode.EB = KeyCodes(selectedprofile, 1)
           For i As Integer = 1 To 8 Step 1
               ' This reverses Load's mapping. For example, Brake(3) reads column 7, the column
               ' that B3 was written to.
               NotchCode.Brake(i) = KeyCodes(selectedprofile, 10 - i)
           Next
           NotchCode.Nutral = KeyCodes(selectedprofile, 10)
           For i As Integer = 1 To 5 Step 1
               NotchCode.Power(i) = KeyCodes(selectedprofile, 10 + i)
           Next
           NotchCode.Reverser(MasconKey.REVERSER_F) = KeyCodes(selectedprofile, 16)
           NotchCode.Reverser(MasconKey.REVERSER_N) = KeyCodes(selectedprofile, 17)
           NotchCode.Reverser(MasconKey.REVERSER_B) = KeyCodes(selectedprofile, 18)
           ' Only KEYDOWN is set from the profile; KEYUP keeps the zero set in New.
           KeyCode_ButtonA(KEYDOWN) = KeyCodes(selectedprofile, 19)
           KeyCode_ButtonB(KEYDOWN) = KeyCodes(selectedprofile, 20)
           KeyCode_ButtonC(KEYDOWN) = KeyCodes(selectedprofile, 21)
           KeyCode_ButtonD(KEYDOWN) = KeyCodes(selectedprofile, 22)
           KeyCode_ATS(KEYDOWN) = KeyCodes(selectedprofile, 23)

           KeyCode_juji(JUJI_UP, KEYDOWN) = KeyCodes(selectedprofile, 24)
           KeyCode_juji(JUJI_DOWN, KEYDOWN) = KeyCodes(selectedprofile, 25)
           KeyCode_juji(JUJI_LEFT, KEYDOWN) = KeyCodes(selectedprofile, 26)
           KeyCode_juji(JUJI_RIGHT, KEYDOWN) = KeyCodes(selectedprofile, 27)

           KeyCode_Select(KEYDOWN) = KeyCodes(selectedprofile, 28)
           KeyCode_Start(KEYDOWN) = KeyCodes(selectedprofile, 29)

       End Sub
   End Class

''' <summary>
''' Thrown by Load when the stored password is missing or does not match. Message is overridden with
''' fixed Japanese and English text.
''' </summary>
Class UnvalidParityException
       Inherits System.Exception
	Public Overrides ReadOnly Property Message() As String
	Get
		Return "パスワードが一致しませんでした。設定ファイルが破損していないか確認してください。" + vbCrLf + "Invalid Password. Check the Setting File."
	End Get
	End Property

End Class

''' <summary>
''' Thrown by Load when the file's version does not match. It carries the version that Load
''' expected, not the one read from the file.
''' </summary>
Friend Class UnvalidVersionException
	Inherits System.Exception
	Private mversion As String
	Public Sub New(ByVal version As String)
		Me.mversion = version
	End Sub

	Public Overrides ReadOnly Property Message() As String
		Get
               ' The message reports mversion, which is the ver argument passed to Load.
               Return "バージョンが一致しませんでした。設定ファイルをご確認ください。このプラグインのバージョンは " & mversion & " です。"
           End Get
	End Property

	Public Property Version() As String
		Get
			Return mversion
		End Get
		Set(ByVal value As String)
			mversion = value
		End Set
	End Property
End Class
