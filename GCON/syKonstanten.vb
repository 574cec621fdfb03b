' ------------------------------------------------------------------------------
' syKonstanten: the application-wide globals and constants of every part.
' Most are set by the programs (company, paths, user) or by CALTEZO's Parameter and
' InitAppUser; those that nothing assigns start with the values their readers need.
' ------------------------------------------------------------------------------
Public Module syKonstanten

    ''' <summary>
    ''' Kind of value CheckDBNull returns for a database null. The code names the same kind in
    ''' many ways, so every name stands for one of six values; the numbers are also passed as
    ''' literals (0 text, 1 Long, 2 Integer, 3 Decimal, 4 Date, 5 Boolean).
    ''' </summary>
    Public Enum enumObjectType
            ' String
            [StrType] = 0
            ''' <summary>
            ''' Members with equal values are aliases, so enumObjectType.TYPEstring =
            ''' enumObjectType.StrType is True. Turning a value back into a name (ToString,
            ''' Enum.GetName) gives one of its group's names, and there is no rule for which one, so
            ''' kinds must be compared by value and never by name.
            ''' </summary>
            [TYPEstring] = 0
            [TYPEstr] = 0
            [CStr] = 0
            [VTString] = 0
            [StrTyp] = 0
            [CStrType] = 0
            [VbString] = 0
            [CaltezoVarchar] = 0
            [CHARACTER_T] = 0
            [CEnmString] = 0
            [TypStr] = 0
            [adtype_string] = 0
            [_String] = 0
            [ObjString] = 0
            [VTStr] = 0
            [StrTrim] = 0
            [ValueTypeString] = 0
            [IsString] = 0
            [gcString] = 0
            ''' <summary>
            ''' The brackets let Visual Basic keywords such as String, Long, Decimal, Date and
            ''' Boolean serve as member names. Outside the enum they are always reached qualified,
            ''' as in enumObjectType.String, which is 0.
            ''' </summary>
            [String] = 0
            [StringType] = 0
            [GFStrType] = 0
            [trmStr] = 0
            [clsTxtD] = 0
            [TextFeld] = 0
            [FLEX_STR] = 0
            [LoString] = 0
            [TYP_String] = 0
            [CHARACTER] = 0
            [cTypeString] = 0
            ''' <summary>
            ''' ObjType is 0 like the rest of the text group. A member's kind comes only from the
            ''' value written after it, not from its name.
            ''' </summary>
            [ObjType] = 0
            [cclstring] = 0
            [CALTEZOString] = 0
            [eString] = 0
            [trString] = 0
            [ot_String] = 0
            [VTYPstr] = 0
            [gFRMTstr] = 0
            [otString] = 0
            [CALTEZOText] = 0
            [VT_STRING] = 0
            [cString] = 0
            [oString] = 0
            [TrimStrType] = 0
            [VTChar] = 0
            [String_Type] = 0
            [StrucStr] = 0
            [TYPE_STR_VALUE] = 0
            [cot_String] = 0
            [trStringType] = 0
            [enmtString] = 0
            [ftStr] = 0
            [tString] = 0
            [myString] = 0
            [StrTrimType] = 0
            [OTYPE_STRING] = 0
            [StrNormString] = 0
            ' Long
            [LngType] = 1
            [TYPElong] = 1
            ''' <summary>
            ''' IntType is 1, the Long kind, not 2. Passing enumObjectType.IntType to CheckDBNull
            ''' asks for the Long kind; the Integer kind is TYPEint or gcint.
            ''' </summary>
            [IntType] = 1
            [TYPElng] = 1
            [CLng] = 1
            [VTLong] = 1
            [LongType] = 1
            [CLngType] = 1
            [CALTEZOLong] = 1
            [CEnmLong] = 1
            [VbLong] = 1
            [VTLng] = 1
            [gcLong] = 1
            [ObjLong] = 1
            ''' <summary>
            ''' OTYPE_INTEGER, ValueTypeInteger, IntegerType, oInteger and tInteger are also 1, in
            ''' the Long group, while the Integer kind is 2.
            ''' </summary>
            [OTYPE_INTEGER] = 1
            [ValueTypeInteger] = 1
            [gcLng] = 1
            [Long] = 1
            [IntegerType] = 1
            [otNumber] = 1
            [GFLongType] = 1
            [Lonum] = 1
            [NUMERISCH_T] = 1
            [eLong] = 1
            [ftLng] = 1
            [Numeric] = 1
            [trmLong] = 1
            [AZ] = 1
            [trLong] = 1
            [oInteger] = 1
            [tInteger] = 1
            [StrucTypeLong] = 1
            [CaltezoLongInteger] = 1
            [TYP_Long] = 1
            [TYPE_LNG_VALUE] = 1
            [FLEX_LNG] = 1
            [StrucLng] = 1
            [_Long_] = 1
            [Zahl] = 1
            [clnglng] = 1
            [Number] = 1
            [clsNumD] = 1
            [TypeClngInt] = 1
            [BigInt] = 1
            [TypLng] = 1
            [adtype_long] = 1
            [cTypeLong] = 1
            [VTYPlng] = 1
            [gFRMTlng] = 1
            [trNumericType] = 1
            [myLong] = 1
            [TypeInt64] = 1
            [enmtLong] = 1
            [StrucLong] = 1
            [ot_Long] = 1
            [TypeLongInteger] = 1
            [TypeNumValue] = 1
            [NummerType] = 1
            [cInt64] = 1
            [longInteger] = 1
            [clsADRESSE] = 1
            ' Integer
            [TYPEint] = 2
            [TYPEinteger] = 2
            [CInt] = 2
            [VbInteger] = 2
            [gFRMTint] = 2
            [CaltezoInteger2] = 2
            [objInteger] = 2
            [Integer_Type] = 2
            ''' <summary>
            ''' TinyInt and ShortType are 2, so they ask for the same Integer kind as TYPEint.
            ''' </summary>
            [TinyInt] = 2
            [TypInt] = 2
            [adtype_int] = 2
            [ShortType] = 2
            [trInteger] = 2
            [VTinteger] = 2
            [ot_Integer] = 2
            [eInteger] = 2
            ' Decimal/Double/Currency
            [CurType] = 3
            [TYPEcurrency] = 3
            [TypeDecimal] = 3
            [DecType] = 3
            [TYPEcur] = 3
            [cdecType] = 3
            ''' <summary>
            ''' TypeCLng is 3, so it selects the Decimal/Double/Currency kind; the Long kind is 1.
            ''' </summary>
            [TypeCLng] = 3
            [CDec] = 3
            [VbDecimal] = 3
            [VTdecimal] = 3
            [VTDbl] = 3
            [CaltezoDecimal] = 3
            [ValueTypeDoubleCurrency] = 3
            [WHR] = 3
            [TYPEdec] = 3
            [VTCur] = 3
            [StrucTypeDecimal] = 3
            [ObjDecimal] = 3
            [TypeDecimalValue] = 3
            [VTCDbl] = 3
            [clsCurD] = 3
            [gcDecimal] = 3
            [StrucCurr] = 3
            [trDecimal] = 3
            [VTdouble] = 3
            [DblType] = 3
            [TYPE_DEC_VALUE] = 3
            [DouType] = 3
            [CaltezoDecimal2] = 3
            [VTYPcur] = 3
            [gFRMTdec] = 3
            [CurrType] = 3
            [tDecimal] = 3
            [Decimal] = 3
            [TypeDouble] = 3
            ''' <summary>
            ''' Numerisch is 3, while Numeric and NUMERISCH_T in the Long group are 1, so names that
            ''' differ only in spelling can select different kinds.
            ''' </summary>
            [Numerisch] = 3
            [CurTyp] = 3
            [cCurrency] = 3
            [CCur] = 3
            [DoubleType] = 3
            [StrucDouble] = 3
            [cdblType] = 3
            [VTdec] = 3
            [TYP_Dezimal] = 3
            [DecimalType] = 3
            [TypeDecimalType] = 3
            [CDouble] = 3
            [ftDec] = 3
            [eDecimal] = 3
            ''' <summary>
            ''' The enum has no separate kind for single, double or currency values: every such name
            ''' here is 3, the same kind as Decimal.
            ''' </summary>
            [dblSingle] = 3
            [StrucDec] = 3
            [CcurType] = 3
            ' Date
            [TYPEdate] = 4
            [DateType] = 4
            [DatType] = 4
            [VTDate] = 4
            [CDat] = 4
            [CALTEZODate] = 4
            [CDatType] = 4
            [VbDate] = 4
            [TYPEdat] = 4
            [DatTyp] = 4
            [DTmType] = 4
            [CDate] = 4
            [ObjDate] = 4
            [DATE] = 4
            [VTYPdat] = 4
            [gFRMTdate] = 4
            [gcDate] = 4
            [CEnmDatumTime] = 4
            [trDate] = 4
            [TypeDateValue] = 4
            [ValueTypeDate] = 4
            [trmDat] = 4
            [Datum] = 4
            [DatumType] = 4
            [StrucDat] = 4
            [TYP_Date] = 4
            [clngdate] = 4
            [GFDateType] = 4
            [LoDate] = 4
            [ADATE_T] = 4
            [TypeDatum] = 4
            [clsDateD] = 4
            [TypDate] = 4
            [adtype_date] = 4
            [DtType] = 4
            [_Date_] = 4
            [DteType] = 4
            [FLEX_DAT] = 4
            [oDAT] = 4
            [tDate] = 4
            [TYPE_DateTime_VALUE] = 4
            [eDate] = 4
            [TypeDateTime] = 4
            [DatTimType] = 4
            [isDate] = 4
            [trmDate] = 4
            [DatumsType] = 4
            [DateTimeType] = 4
            [trDateType] = 4
            [myDate] = 4
            [enmtDate] = 4
            [FixDatum] = 4
            [VT_DATE] = 4
            [cTypeDate] = 4
            [ot_Date] = 4
            [cot_Date] = 4
            [DT] = 4
            [DatTimeType] = 4
            [adDate] = 4
            [ftDat] = 4
            [StrucTypeDate] = 4
            ' Boolean / -1|0 flag
            [BoolType] = 5
            [VTYPbol] = 5
            [CEnmBoolean] = 5
            [TypeBoolean] = 5
            [BOOLEAN_T] = 5
            [FLEX_BOO] = 5
            [BoolTyp] = 5
            [TYPEbit] = 5
            [TypeLogic] = 5
            [Boolean] = 5
            [cboolType] = 5
            [LoBoolean] = 5
            [cTypeBoolean] = 5
            [oBoolean] = 5
            [trueBoolean] = 5
            [_Boolean_] = 5
            [BolType] = 5
            [BooType] = 5
            [trBit] = 5
            [GFBoolType] = 5
    End Enum

    ' Delimiter of the values written into SQL text ("): SQL Server with QUOTED_IDENTIFIER OFF
    ' and Access read "..." as a string literal; Replace_Az turns " inside values into '.
    Public Const gAZ As String = Chr(34)

    ' Shortcuts for the kind argument of CheckDBNull.
    Public Const gcstr As enumObjectType = enumObjectType.StrType
    ''' <summary>
    ''' Each shortcut names one kind by value: gcstr 0, gclng 1, gcint 2, gcdec 3 and gcdat 4. There
    ''' is no shortcut for the Boolean kind, so it needs a member such as BoolType or the literal 5.
    ''' </summary>
    Public Const gclng As enumObjectType = enumObjectType.LngType
    Public Const gcint As enumObjectType = enumObjectType.TYPEint
    Public Const gcdec As enumObjectType = enumObjectType.DecType
    Public Const gcdat As enumObjectType = enumObjectType.DatType

    ' Connections: company database (dbConnection), company directory PelvetorMain
    ' (dbConnectionM), mail-merge database and program-update template.
    Public gCnn As OleDbConnection
    ''' <summary>
    ''' The four connections have no initializer and stay Nothing until a program assigns them. As
    ''' module fields they are shared by every caller, so opening or closing one does so for all its
    ''' users.
    ''' </summary>
    Public gCnnM As OleDbConnection
    Public gCnnT As OleDbConnection
    Public gCnnTemplate As OleDbConnection
    ' "S" SQL Server, "A" Access; gUnicode is the prefix of a Unicode text literal (N'...').
    Public gDBsql As String = ""
    Public gUnicode As String = ""
    Public gSQLserver As String = ""
    Public gDB As String = ""
    Public gDBM As String = ""
    Public gDBtemplate As String = ""
    Public gMainDbType As String = ""
    Public gPath As String = ""

    ' Scratch parts of SELECT statements handed to the Load_..._Liste methods.
    Public gSQLwhere As String = ""
    ''' <summary>
    ''' Both fields keep their text until the next assignment. A caller of a Load_..._Liste method
    ''' must therefore set both, clearing the one it does not need, or it passes on the previous
    ''' caller's clause.
    ''' </summary>
    Public gSQLlimit As String = ""

    ' Scratch result of message boxes in error handlers.
    Public rC As MsgBoxResult

    ' User, company and folders. No folder ends with "\".
    Public gWinUser As String = ""
    ''' <summary>
    ''' gFirma starts at 0 and gFirmaLand at "A", and both keep these values until a program sets
    ''' the company.
    ''' </summary>
    Public gFirma As Long
    Public gFirmaLand As String = "A"
    Public gFilePath As String = ""
    Public gDokPath As String = ""
    ''' <summary>
    ''' Evaluated once, when the module is first used: the current user's roaming application-data
    ''' folder with "Pelvetor" appended. Path.Combine only builds the text and does not create the
    ''' folder.
    ''' </summary>
    Public gUserApplPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Pelvetor")
    ''' <summary>
    ''' TrimEnd keeps the rule that no folder ends in a separator: a temp path of C:\Temp\ becomes
    ''' C:\Temp and /tmp/ becomes /tmp, so joining a file name with one separator never doubles it.
    ''' </summary>
    Public gTempPath As String = Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
    Public gCmdRC As String = ""
    Public gMousePosX As Integer
    Public gMousePosY As Integer

    ' In-memory tables filled by CALTEZO (codes, additional fields, exchange rates, projects
    ' and areas of the user).
    Public gDTcodepos As New DataTable
    ''' <summary>
    ''' Each table is created empty, with no columns and no rows, when the module initializes, so
    ''' code that reads one before CALTEZO fills it finds zero rows. Assigning a new DataTable to a
    ''' field replaces the shared reference, so code still holding the old table no longer sees
    ''' updates.
    ''' </summary>
    Public gDTfldref As New DataTable
    Public gDTwcd As New DataTable
    Public gProjektListe As New DataTable
    Public gBereichListe As New DataTable

    ' Colours of the user's screens (BENUTZER.USRc...).
    Public gAppHeader As New Appearance
    ''' <summary>
    ''' Each Appearance is created once with the module and shared by reference, so a property
    ''' changed through gAppHeader is seen by every holder of that same object.
    ''' </summary>
    Public gAppBottom As New Appearance
    Public gAppTab As New Appearance
    Public gAppTabActiv As New Appearance
    Public gAppTabClient As New Appearance
    Public gappGridHdr As New Appearance
    Public gappGridRow As New Appearance

    ' Settings of the logged-in user (InitAppUser).
    Public gUSRland As String = ""
    Public gUSRpdf As String = ""
    Public gUSRvertraulich As String = ""
    Public gWVcontrol As String = ""
    Public gWVOutlook As Boolean
    Public gWVdoppelt As Boolean
    Public gWVOutlookReminder As Integer
    Public gMailsubject As String = ""
    Public gPJwcd As String = ""
    Public gPJAgenDone As Boolean

    ' Program options (Parameter).
    Public gProjektSicherheit As String = "0"
    Public gGFcontrol As String = "0"
    Public gDTOcontrol As String = "0"
    Public gADtelUpdate As String = "0"
    ''' <summary>
    ''' Both are .NET custom patterns: a two-digit day, two-digit month and four-digit year, with
    ''' points between and leading zeros kept. MM means month, whereas mm would mean minutes.
    ''' </summary>
    Public gDatfmt As String = "dd.MM.yyyy"
    Public gGebDatfmt As String = "dd.MM.yyyy"
    Public gParGFseitMonate As Long = -2
    Public gVtlSelect As Boolean
    Public gProjektnrDefault As String = ""
    Public gMailFont As String = "Verdana"
    Public gMailFontSize As String = "11"
    Public gKopieVtlFirma As Boolean
    Public gTelInTermin As Boolean
    Public gPJAgen As String = "N"
    Public gTAPIactive As Boolean
    Public gTAPIunknownMsg As Boolean
    Public gTAPImin As String = ""
    Public gSaveMail As Boolean
    Public gTSTupdate As Boolean
    ''' <summary>
    ''' gMwStPosAnleger and gSucheGenerisch start True, unlike the other Boolean options, which
    ''' start False. They stay on unless Parameter turns them off.
    ''' </summary>
    Public gMwStPosAnleger As Boolean = True
    Public gMwStText As String = "Umsatzsteuer"
    Public gMwStTextKurz As String = "USt."
    Public gMove2Folder As String = ""
    Public gMsgfileForward As Boolean
    Public gMailDelMov As String = ""
    Public gSucheGenerisch As Boolean = True
    Public gI3misch As Boolean
    ''' <summary>
    ''' Declared As Object and Nothing until assigned, so any member used through it is resolved
    ''' only at run time.
    ''' </summary>
    Public gPARSY9 As Object
    Public gPgmIP As Long
    Public gTHpgm As Boolean
    Public gELO As Boolean
    Public gSecVKpreise As Boolean
    Public gMangelMailTo As String = ""
    Public gMangelMailBody As String = ""
    Public gDeleteMailOut As Boolean

    ' Customer options (*PAR/CU1, slots split at "|").
    Public gCustOpt05 As String
    ''' <summary>
    ''' gCustOpt10 is the only Double among the custom options and starts at 0. A text slot split
    ''' from *PAR/CU1 has to be converted to a number before it is stored here.
    ''' </summary>
    Public gCustOpt10 As Double
    ''' <summary>
    ''' The String custom options have no initializer and are Nothing until assigned. In Visual
    ''' Basic, Nothing = "" is True, but calling Trim or reading Length on one throws
    ''' NullReferenceException.
    ''' </summary>
    Public gCustOpt11 As String
    Public gCustOpt37 As String
    Public gCustOpt51 As String
    Public gCustOpt01 As String
    Public gCustOpt02 As String
    Public gCustOpt03 As String
    Public gCustOpt04 As String
    Public gCustOpt06 As String
    Public gCustOpt07 As String
    Public gCustOpt08 As String
    Public gCustOpt09 As String
    Public gCustOpt12 As String
    Public gCustOpt13 As String
    Public gCustOpt14 As String
    Public gCustOpt15 As String
    Public gCustOpt16 As String
    Public gCustOpt17 As String
    Public gCustOpt18 As String
    Public gCustOpt19 As String
    Public gCustOpt20 As String
    Public gCustOpt21 As String
    Public gCustOpt22 As String
    Public gCustOpt23 As String
    Public gCustOpt24 As String
    Public gCustOpt25 As String
    Public gCustOpt26 As String
    Public gCustOpt27 As String
    Public gCustOpt28 As String
    Public gCustOpt29 As String
    Public gCustOpt30 As String
    Public gCustOpt31 As String
    Public gCustOpt32 As String
    Public gCustOpt33 As String
    Public gCustOpt34 As String
    Public gCustOpt35 As String
    Public gCustOpt36 As String
    Public gCustOpt38 As String
    Public gCustOpt39 As String
    Public gCustOpt40 As String
    Public gCustOpt41 As String
    Public gCustOpt42 As String
    Public gCustOpt43 As String
    Public gCustOpt44 As String
    Public gCustOpt45 As String
    Public gCustOpt46 As String

End Module
