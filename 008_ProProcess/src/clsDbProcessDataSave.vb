' Writes one timestamped row of tag values into a per-action process-data table in SQL Server
' through ADO, and collects the device writes that limit checks ask for. A caller first validates
' and converts raw values with ConvertValue, loads the converted tags with SetTagNameValue (or
' resets them with TagNameValueClear), and then calls ProcessDataWrite. ProcessDataWrite picks the
' table name from the header fields, creates the table and any missing columns, inserts the row,
' and runs the limit procedure for each numeric tag. It fills the device-list arrays that
' WriteDeviceList and WriteDeviceListCount expose afterwards. Every database step uses the open
' connection in Con.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class clsDbProcessDataSave
	
	''' <summary>
	''' Open ADO connection used by every command in the class; it must be set before ConvertValue
	''' or ProcessDataWrite is called.
	''' </summary>
	Public Con As ADODB.Connection
	
	'Header
	Public ActionId As String
	''' <summary>
	''' The first character selects how ProcessDataWrite names the target table (Y, M, D, N or S);
	''' any other first character, or an empty value, ends ProcessDataWrite with -1.
	''' </summary>
	Public TableUnit As String
	''' <summary>
	''' Formatted into the table name for the Y, M and D units, and written as the row's Datetime
	''' value.
	''' </summary>
	Public DateTime As Date
	
	'TagNameValue
	Private mTagCount As Short
	''' <summary>
	''' mTagName, mTagDataType and mTagValue are parallel, 1-based arrays of mTagCount entries; slot
	''' 0 is never filled.
	''' </summary>
	Private mTagName() As String
	Private mTagDataType() As String
	Private mTagValue() As Object
	
	'SetDB Control Device
	Private mWriteDeviceList() As Object
	''' <summary>
	''' mWriteDeviceList holds one clsDeviceInfo array per limit hit, in slots 1 to
	''' mWriteDeviceListCount; slot 0 stays unused.
	''' </summary>
	Private mWriteDeviceListCount As Integer
	''' <summary>
	''' Raw byte copy from a Short into an Integer; ConvertValue uses it to reinterpret a signed
	''' 16-bit value's low bytes as an unsigned number.
	''' </summary>
	Private Declare Sub memcpy Lib "kernel32" Alias "RtlMoveMemory" (ByRef MemDst As Integer, ByRef MemSrc As Short, ByVal MemLen As Integer)
	
	Public Function ConvertValue(ByRef TagName As String, ByRef DataType As String, ByRef RawValue As Object, ByRef tagValue As Double, ByRef tagString As String, ByRef ErrMsg As String, ByRef modDbAccess As ProProcess.modDbAccess) As Short
		Dim iRetCode As Short
		Dim Tmp16Bit As Short
		Dim Tmp32Bit As Integer
		Dim ErrParam() As String
		Dim Com As ADODB.Command
		Dim dbAction As Short
		
		ErrMsg = ""
		
		'Check Correct TagName, DataType
		Select Case modDbAccess.DbTagTypeCheck(TagName, DataType)
			' The type check returns -1 for an unknown tag and 1 for a type mismatch; any other
			' result falls through to the value checks below.
			Case -1 'Wrong TagName
				ConvertValue = -10
				Exit Function
			Case 1 'Wrong DataType
				ConvertValue = -9
				Exit Function
		End Select
		
		'!-------------------------
		'! Check Correct RawValue
		Select Case DataType
			' Strings and the time types return here and never reach the stored procedure, so no
			' range check applies to them.
			Case "String"
				tagString = RawValue
				ConvertValue = 1
				Exit Function
			Case "TIME", "TIME_OF_DAY", "DATE", "DATE_AND_TIME"
				tagValue = RawValue
				ConvertValue = 0
				Exit Function
		End Select
		
		
		'!-------------------------
		'!Check Inner Value
		iRetCode = -100
		Com = New ADODB.Command
		Com.let_ActiveConnection(Con)
		
		' From here on, a runtime error such as a failed conversion of RawValue jumps to the error
		' block with iRetCode still -100, which reports through the Case Else branch.
		On Error GoTo ExecPrc_ValueError
		Select Case DataType
			Case "8Bit(BCD)"
				' BCD values must fit in their decimal digits: 2 digits for 8 bits (0-99), 4 for
				' 16 bits and 8 for 32 bits.
				If RawValue < 0 Or RawValue > 99 Then
					iRetCode = -100
					GoTo ExecPrc_ValueError
				End If
			Case "16Bit(BCD)"
				If RawValue < 0 Or RawValue > 9999 Then
					iRetCode = -100
					GoTo ExecPrc_ValueError
				End If
			Case "32Bit(BCD)"
				If RawValue < 0 Or RawValue > 99999999 Then
					iRetCode = -100
					GoTo ExecPrc_ValueError
				End If
		End Select
		
		' ADO passes stored-procedure parameters by position by default, so the order they are
		' appended in must match the procedure's own parameter list.
		Com.Parameters.Append(Com.CreateParameter("@TagName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 80))
		Com.Parameters("@TagName").Value = TagName
		Com.Parameters.Append(Com.CreateParameter("@DataType", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30))
		Com.Parameters("@DataType").Value = DataType
		
		Select Case DataType
			Case "16Bit(Signed)", "16Bit(UnSigned)", "16Bit(BCD)", "16Bit(HEX)", "Bit"
				Com.CommandText = "ProcIntToTagValue"
				Com.Parameters.Append(Com.CreateParameter("@RawValue", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
				Tmp32Bit = 0
				' Assigning to a Short raises an overflow error for values outside -32768 to
				' 32767, and that error goes to the error block.
				Tmp16Bit = RawValue
				' Copying only the two low bytes into a zeroed Integer zero-extends the value. For
				' example, -1 (FFFF) arrives as 65535, and 1234 stays 1234.
				memcpy(Tmp32Bit, Tmp16Bit, 2)
				Com.Parameters("@RawValue").Value = Tmp32Bit
			Case "32Bit(Signed)", "32Bit(UnSigned)", "32Bit(BCD)", "32Bit(HEX)"
				Com.CommandText = "ProcIntToTagValue"
				Com.Parameters.Append(Com.CreateParameter("@RawValue", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
				' A 32-bit value is passed unchanged; a value outside the Integer range raises an
				' overflow error that goes to the error block.
				Tmp32Bit = RawValue
				Com.Parameters("@RawValue").Value = Tmp32Bit
			Case "Float", "Double"
				Com.CommandText = "ProcDoubleToTagValue"
				Com.Parameters.Append(Com.CreateParameter("@RawValue", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput))
				Com.Parameters("@RawValue").Value = CDbl(RawValue)
			Case "8Bit(Signed)", "8Bit(UnSigned)", "8Bit(BCD)", "8Bit(HEX)"
				Com.CommandText = "ProcIntToTagValue"
				Com.Parameters.Append(Com.CreateParameter("@RawValue", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
				Tmp32Bit = 0
				Tmp16Bit = RawValue
				' Only the lowest byte is copied, so for example -1 becomes 255 and 300 (012C)
				' becomes 44.
				memcpy(Tmp32Bit, Tmp16Bit, 1)
				Com.Parameters("@RawValue").Value = Tmp32Bit
			Case Else
				'!WrongDataType
				iRetCode = -8
				GoTo ExecPrc_ValueError
		End Select
		' The procedure returns @Status (1 = string result, 0 = numeric result, anything else = an
		' error code), together with the converted number and text.
		Com.Parameters.Append(Com.CreateParameter("@Status", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput))
		Com.Parameters.Append(Com.CreateParameter("@TagValue", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamOutput))
		Com.Parameters.Append(Com.CreateParameter("@TagString", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 64))
		Com.Execute( , , ADODB.ExecuteOptionEnum.adExecuteNoRecords + ADODB.CommandTypeEnum.adCmdStoredProc)
		
		'!-------------------------
		'Return Result
		dbAction = Com.Parameters("@Status").Value
		' Any status other than 0 or 1 is returned to the caller as the error code, after it has
		' been reported through SetLastError.
		Select Case dbAction
			Case 1 'String Event
				tagString = Com.Parameters("@TagString").Value
				tagValue = Com.Parameters("@TagValue").Value
				iRetCode = 1
			Case 0
				tagValue = Com.Parameters("@TagValue").Value
				iRetCode = 0
			Case Else
				iRetCode = dbAction
				GoTo ExecPrc_ValueError
		End Select
		
		Com = Nothing
		ConvertValue = iRetCode
		Exit Function
		
' Reports the failure through SetLastError. The code chosen depends on iRetCode, and the extra
' parameters are the tag name, the data type and, for most cases, the raw value.
ExecPrc_ValueError: 
		Com = Nothing
		Select Case iRetCode
			Case -1
				ReDim ErrParam(2)
				ErrParam(0) = TagName
				ErrParam(1) = DataType
				ErrParam(2) = RawValue
				Call SetLastError(&HC0B0066F, ErrParam)
			Case -2
				ReDim ErrParam(2)
				ErrParam(0) = TagName
				ErrParam(1) = DataType
				ErrParam(2) = RawValue
				Call SetLastError(&HC0B00670, ErrParam)
			Case -3
				ReDim ErrParam(2)
				ErrParam(0) = TagName
				ErrParam(1) = DataType
				ErrParam(2) = RawValue
				Call SetLastError(&HC0B00671, ErrParam)
			Case -4
				ReDim ErrParam(2)
				ErrParam(0) = TagName
				ErrParam(1) = DataType
				ErrParam(2) = RawValue
				Call SetLastError(&HC0B00672, ErrParam)
			Case -5
				ReDim ErrParam(0)
				ErrParam(0) = TagName
				Call SetLastError(&HC0B00673, ErrParam)
			Case -6
				ReDim ErrParam(1)
				ErrParam(0) = TagName
				ErrParam(1) = DataType
				Call SetLastError(&HC0B00674, ErrParam)
			Case -7
				ReDim ErrParam(2)
				ErrParam(0) = TagName
				ErrParam(1) = DataType
				ErrParam(2) = RawValue
				Call SetLastError(&HC0B00675, ErrParam)
			Case -8
				ReDim ErrParam(1)
				ErrParam(0) = TagName
				ErrParam(1) = DataType
				Call SetLastError(&HC0B00676, ErrParam)
			Case Else
				ReDim ErrParam(2)
				ErrParam(0) = TagName
				ErrParam(1) = DataType
				ErrParam(2) = RawValue
				Call SetLastError(&HC0B00677, ErrParam)
		End Select
		' The message is read from Err after SetLastError, so the caller gets the same text as the
		' code that was reported.
		ErrMsg = Err.Description
		ConvertValue = iRetCode
	End Function
	
	''' <summary>
	''' cTag is read from index 1 to UBound, so element 0 is ignored. Tags whose ConvertValue is
	''' Nothing are skipped. Two passes are used: the first counts the tags that have a value so the
	''' arrays can be sized exactly, and the second copies name, type and value into consecutive
	''' slots from 1.
	''' </summary>
	Public Sub SetTagNameValue(ByRef cTag() As clsTagManagement)
		Dim TempTagCount As Short
		Dim i As Short
		Dim cnt As Short
		
		TempTagCount = UBound(cTag)
		
		'!Get number of tag set value
		cnt = 0
		For i = 1 To TempTagCount
			If Not IsNothing(cTag(i).ConvertValue) Then
				cnt = cnt + 1
			End If
		Next i
		' With no tag holding a value, mTagCount is 0 and each array keeps only the unused slot 0,
		' so every loop in ProcessDataWrite runs zero times.
		mTagCount = cnt
		
		'!Redim setdb array
		ReDim mTagName(mTagCount)
		ReDim mTagDataType(mTagCount)
		ReDim mTagValue(mTagCount)
		
		'!Get tag name, data type, value
		cnt = 1
		For i = 1 To TempTagCount
			If Not IsNothing(cTag(i).ConvertValue) Then
				mTagName(cnt) = cTag(i).TagName
				mTagDataType(cnt) = cTag(i).DataType
				mTagValue(cnt) = cTag(i).ConvertValue
				cnt = cnt + 1
			End If
		Next i
		
	End Sub
	
	''' <summary>
	''' Empties both the tag set and the device-write results, so a following ProcessDataWrite
	''' inserts only the Datetime column.
	''' </summary>
	Public Sub TagNameValueClear()
		ReDim mTagName(1)
		ReDim mTagDataType(1)
		ReDim mTagValue(1)
		ReDim mWriteDeviceList(1)
		mTagCount = 0
		mWriteDeviceListCount = 0
	End Sub
	
	''' <summary>
	''' Runs six stages in a fixed order, each with its own error label: resolve the table name and
	''' look it up (-1), create the table (-2), read its columns (-3), add missing columns (-4),
	''' insert the row (-5), and run the limit control (-6). On success it returns -7 when any tag
	''' hit the all-limit status, -9 when some value could not be stored in its existing column, and
	''' otherwise 0.
	''' </summary>
	Public Function ProcessDataWrite(ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short
		
		Dim ProcessDataPrefix As String
		Dim Column() As String
		
		Dim CmnColumn As ADODB.Command
		Dim CmnCreateTable As ADODB.Command
		Dim CmnGetColumnInfo As ADODB.Command
		Dim CmnAddColumn As ADODB.Command
		Dim CmnInsertProcessData As ADODB.Command
		Dim CmnInsertLimitControl As ADODB.Command
		Dim CmnReadDeviceList As ADODB.Command
		Dim OffLimitTag As String
		Dim AllLimit As Boolean
		Dim AllLimitTag As String
		Dim DeviceListId As Integer
		Dim DeviceCount As Integer
		Dim ReDeviceInfo As clsDeviceInfo
		Dim ErrParam() As String
		Dim retCode As Integer
		
		
		CmnColumn = New ADODB.Command
		CmnCreateTable = New ADODB.Command
		CmnGetColumnInfo = New ADODB.Command
		CmnAddColumn = New ADODB.Command
		CmnInsertProcessData = New ADODB.Command
		CmnInsertLimitControl = New ADODB.Command
		CmnReadDeviceList = New ADODB.Command
		
		' The same caller-supplied timeout applies to every command created here.
		CmnColumn.CommandTimeout = SQLTimeout
		CmnCreateTable.CommandTimeout = SQLTimeout
		CmnGetColumnInfo.CommandTimeout = SQLTimeout
		CmnAddColumn.CommandTimeout = SQLTimeout
		CmnInsertProcessData.CommandTimeout = SQLTimeout
		CmnInsertLimitControl.CommandTimeout = SQLTimeout
		CmnReadDeviceList.CommandTimeout = SQLTimeout
		
		Dim Rs As ADODB.Recordset
		Rs = New ADODB.Recordset
		
		On Error GoTo ProcessDataWriteError
		
		ErrMsg = ""
		OffLimitTag = ""
		
		' Y, M and D add the year, year+month or year+month+day of DateTime, so rows land in
		' yearly, monthly or daily tables. N uses one table per ActionId.
		Select Case Left(TableUnit, 1)
			Case "Y"
				ProcessDataPrefix = "D_ProcessData_" & ActionId & "_" & VB6.Format(DateTime, "yyyy")
			Case "M"
				ProcessDataPrefix = "D_ProcessData_" & ActionId & "_" & VB6.Format(DateTime, "yyyymm")
			Case "D"
				ProcessDataPrefix = "D_ProcessData_" & ActionId & "_" & VB6.Format(DateTime, "yyyymmdd")
			Case "N"
				ProcessDataPrefix = "D_ProcessData_" & ActionId
			Case "S"
				' S takes the table name literally from the third character on. For example,
				' TableUnit "S:Batch" gives the table "Batch".
				ProcessDataPrefix = Right(TableUnit, Len(TableUnit) - 2)
			Case Else
				GoTo ProcessDataWriteError
		End Select
		
		'Search Last record table
		
		'Get Tablename from last info date time table
		CmnColumn.let_ActiveConnection(Con)
		' CommandType 1 is adCmdText; the ? markers make ADO build the parameter collection, which
		' is then filled by position.
		CmnColumn.CommandType = 1
		CmnColumn.CommandText = "sp_tables ?,?"
		CmnColumn.Parameters(0).Value = ProcessDataPrefix 'Table name
		CmnColumn.Parameters(1).Value = "dbo" 'Owner
		' Opened forward-only (0) and read-only (1); an empty result means no dbo table with that
		' name exists yet.
		Rs.Open(CmnColumn, , 0, 1)
		
		On Error GoTo ProcessDataWriteError_CreateTable
		
		'!Create Table
		CmnCreateTable.let_ActiveConnection(Con)
		CmnCreateTable.CommandType = 1
		If Rs.EOF Then 'First time process
			Rs.Close()
			' Closing brackets are doubled so the name stays inside the [ ] identifier quoting. A
			' new table starts with only the identity ID and the Datetime columns.
			CmnCreateTable.CommandText = "CREATE TABLE [dbo].[" & Replace(ProcessDataPrefix, "]", "]]") & "]([ID] [int] IDENTITY(1,1) NOT NULL," & "[Datetime] [datetime] NOT NULL," & "CONSTRAINT [PK_" & Replace(ProcessDataPrefix, "]", "]]") & "] PRIMARY KEY CLUSTERED ([ID] Asc)WITH (PAD_INDEX  = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY]) ON [PRIMARY]"
			'Execute Create Table
			CmnCreateTable.Execute()
		Else
			'Table exist then data continue to next process
			Rs.Close()
		End If
		
		On Error GoTo ProcessDataWriteError_GetColumn
		
		CmnGetColumnInfo.let_ActiveConnection(Con)
		CmnGetColumnInfo.CommandType = 1
		CmnGetColumnInfo.CommandText = "sp_columns ?, ?"
		CmnGetColumnInfo.Parameters(0).Value = ProcessDataPrefix
		CmnGetColumnInfo.Parameters(1).Value = "dbo"
		' Reads the table's existing columns, so only tags without a column get an ALTER TABLE
		' below.
		Rs.Open(CmnGetColumnInfo, , 0, 1)
		'!Store Column name
		Dim Column_Renamed(1024) As String
		' Tag columns are collected from index 1 with their SQL type names, skipping the ID and
		' Datetime columns. More than 1024 such columns would exceed these arrays and raise an
		' error that returns -3.
		Dim ColumnType(1024) As String
		Dim cntColumn As Integer
		Dim ColumnName As String
		Dim ColumnNativeDataType As String
		
		cntColumn = 0
		Do While Rs.EOF = False
			ColumnName = Rs.Fields("COLUMN_NAME").Value
			ColumnNativeDataType = Rs.Fields("TYPE_NAME").Value
			If ColumnName <> "ID" And ColumnName <> "Datetime" Then
				cntColumn = cntColumn + 1
				Column_Renamed(cntColumn) = ColumnName
				ColumnType(cntColumn) = ColumnNativeDataType
			End If
			Rs.MoveNext()
		Loop 
		Rs.Close()
		
		' Trims both arrays so cntColumn bounds the name and type lookups below.
		ReDim Preserve Column_Renamed(cntColumn)
		ReDim Preserve ColumnType(cntColumn)
		
		On Error GoTo ProcessDataWriteError_AddColumn
		
		Dim cnt As Integer
		Dim matched As Boolean
		Dim cn As Integer
		'!Add Column TagName
		'-----------
		ReDim Column(0)
		If mTagCount >= 1 Then
			ReDim Column(mTagCount)
		End If
		Dim sql_Renamed As String
		
		' Column(cnt) ends up holding the existing column's SQL type for the tag, or "" when the
		' column is created here. The insert stage treats "" as a match because the new column's
		' type was chosen to fit the value.
		For cnt = 1 To mTagCount
			matched = False
			Column(cnt) = ""
			For cn = 1 To cntColumn
				If mTagName(cnt) = Column_Renamed(cn) Then
					Column(cnt) = ColumnType(cn)
					matched = True
					Exit For
				End If
			Next cn
			If matched = False Then 'Create column
				CmnAddColumn = Nothing
				CmnAddColumn = New ADODB.Command
				CmnAddColumn.let_ActiveConnection(Con)
				CmnAddColumn.CommandType = 1
				CmnAddColumn.CommandTimeout = SQLTimeout
				' The column type follows the tag type and the value's runtime type. Integer-like
				' types and Float get real, while Double and the time types get float. A value
				' that arrived as a string gets nvarchar(32), and String tags get nvarchar(1020).
				Select Case mTagDataType(cnt)
					Case "16Bit(Signed)", "16Bit(UnSigned)", "16Bit(BCD)", "16Bit(HEX)", "32Bit(Signed)", "32Bit(UnSigned)", "32Bit(BCD)", "32Bit(HEX)", "Float", "Bit", "8Bit(Signed)", "8Bit(UnSigned)", "8Bit(HEX)", "8Bit(BCD)"
						'select string or real
						If VarType(mTagValue(cnt)) = VariantType.String Then
							sql_Renamed = "ALTER TABLE [dbo].[" & Replace(ProcessDataPrefix, "]", "]]") & "] ADD [" & Replace(mTagName(cnt), "]", "]]") & "] [nvarchar](32) NULL"
						Else
							sql_Renamed = "ALTER TABLE [dbo].[" & Replace(ProcessDataPrefix, "]", "]]") & "] ADD [" & Replace(mTagName(cnt), "]", "]]") & "] [real] NULL"
						End If
					Case "Double", "TIME", "TIME_OF_DAY", "DATE", "DATE_AND_TIME"
						'select string or float
						If VarType(mTagValue(cnt)) = VariantType.String Then
							sql_Renamed = "ALTER TABLE [dbo].[" & Replace(ProcessDataPrefix, "]", "]]") & "] ADD [" & Replace(mTagName(cnt), "]", "]]") & "] [nvarchar](32) NULL"
						Else
							sql_Renamed = "ALTER TABLE [dbo].[" & Replace(ProcessDataPrefix, "]", "]]") & "] ADD [" & Replace(mTagName(cnt), "]", "]]") & "] [float] NULL"
						End If
					Case "String"
						sql_Renamed = "ALTER TABLE [dbo].[" & Replace(ProcessDataPrefix, "]", "]]") & "] ADD [" & Replace(mTagName(cnt), "]", "]]") & "] [nvarchar](1020) NULL"
					Case Else
						GoTo ProcessDataWriteError_AddColumn
				End Select
				CmnAddColumn.CommandText = sql_Renamed
				CmnAddColumn.Execute()
			End If
		Next cnt
		
		'----------
		
		On Error GoTo ProcessDataWriteError_InsertProcessData
		
		'!insert Process Data
		CmnInsertProcessData.let_ActiveConnection(Con)
		CmnInsertProcessData.CommandType = 1
		' The table name is quoted with double quotes here (embedded quotes doubled), while
		' columns use brackets. With two tags A and B the text is INSERT "T" ([Datetime], [A],
		' [B]) VALUES (?, ?, ?).
		sql_Renamed = "INSERT """ & Replace(ProcessDataPrefix, """", """""") & """ ([Datetime]"
		For cnt = 1 To mTagCount
			sql_Renamed = sql_Renamed & ", [" & Replace(mTagName(cnt), "]", "]]") & "]"
		Next cnt
		sql_Renamed = sql_Renamed & ") VALUES (?"
		For cnt = 1 To mTagCount
			sql_Renamed = sql_Renamed & ", ?"
		Next cnt
		sql_Renamed = sql_Renamed & ")"
		CmnInsertProcessData.CommandText = sql_Renamed
		'!Set ??
		CmnInsertProcessData.Parameters(0).Value = DateTime
		For cnt = 1 To mTagCount
			Select Case mTagDataType(cnt)
				Case "16Bit(Signed)", "16Bit(UnSigned)", "16Bit(BCD)", "16Bit(HEX)", "32Bit(Signed)", "32Bit(UnSigned)", "32Bit(BCD)", "32Bit(HEX)", "Bit", "8Bit(Signed)", "8Bit(UnSigned)", "8Bit(HEX)", "8Bit(BCD)"
					If VarType(mTagValue(cnt)) = VariantType.String Then 'Actually is script pass string but it should to be integer
						' A string value is stored only in an nvarchar column or a column just
						' created for it; otherwise the tag gets NULL and is added to OffLimitTag.
						If Column(cnt) = "nvarchar" Or Column(cnt) = "" Then
							CmnInsertProcessData.Parameters(cnt).Value = CStr(mTagValue(cnt))
						Else
							' OffLimitTag becomes a comma-separated list of tag names whose values
							' did not fit the existing column, for example "A,C". A non-empty list
							' makes the function return -9.
							CmnInsertProcessData.Parameters(cnt).Value = System.DBNull.Value
							If OffLimitTag <> "" Then OffLimitTag = OffLimitTag & ","
							OffLimitTag = OffLimitTag & mTagName(cnt)
						End If
					Else
						If Column(cnt) = "real" Or Column(cnt) = "" Then
							CmnInsertProcessData.Parameters(cnt).Value = CSng(mTagValue(cnt))
						Else
							CmnInsertProcessData.Parameters(cnt).Value = System.DBNull.Value
							If OffLimitTag <> "" Then OffLimitTag = OffLimitTag & ","
							OffLimitTag = OffLimitTag & mTagName(cnt)
						End If
					End If
				Case "Float"
					If VarType(mTagValue(cnt)) = VariantType.String Then 'Actually is script pass string but it should to be float
						If Column(cnt) = "nvarchar" Or Column(cnt) = "" Then
							CmnInsertProcessData.Parameters(cnt).Value = CStr(mTagValue(cnt))
						Else
							CmnInsertProcessData.Parameters(cnt).Value = System.DBNull.Value
							If OffLimitTag <> "" Then OffLimitTag = OffLimitTag & ","
							OffLimitTag = OffLimitTag & mTagName(cnt)
						End If
					Else
						If Column(cnt) = "real" Or Column(cnt) = "" Then
							CmnInsertProcessData.Parameters(cnt).Value = CSng(mTagValue(cnt))
						Else
							CmnInsertProcessData.Parameters(cnt).Value = System.DBNull.Value
							If OffLimitTag <> "" Then OffLimitTag = OffLimitTag & ","
							OffLimitTag = OffLimitTag & mTagName(cnt)
						End If
					End If
				Case "Double", "TIME", "TIME_OF_DAY", "DATE", "DATE_AND_TIME"
					If VarType(mTagValue(cnt)) = VariantType.String Then 'Actually is script pass string but it should to be float
						If Column(cnt) = "nvarchar" Or Column(cnt) = "" Then
							CmnInsertProcessData.Parameters(cnt).Value = CStr(mTagValue(cnt))
						Else
							CmnInsertProcessData.Parameters(cnt).Value = System.DBNull.Value
							If OffLimitTag <> "" Then OffLimitTag = OffLimitTag & ","
							OffLimitTag = OffLimitTag & mTagName(cnt)
						End If
					Else
						If Column(cnt) = "float" Or Column(cnt) = "" Then
							CmnInsertProcessData.Parameters(cnt).Value = CDbl(mTagValue(cnt))
						Else
							CmnInsertProcessData.Parameters(cnt).Value = System.DBNull.Value
							If OffLimitTag <> "" Then OffLimitTag = OffLimitTag & ","
							OffLimitTag = OffLimitTag & mTagName(cnt)
						End If
					End If
				Case "String"
					If Column(cnt) = "nvarchar" Or Column(cnt) = "" Then
						CmnInsertProcessData.Parameters(cnt).Value = CStr(mTagValue(cnt))
					Else
						CmnInsertProcessData.Parameters(cnt).Value = System.DBNull.Value
						If OffLimitTag <> "" Then OffLimitTag = OffLimitTag & ","
						OffLimitTag = OffLimitTag & mTagName(cnt)
					End If
				Case Else
					GoTo ProcessDataWriteError_InsertProcessData
			End Select
		Next cnt
		' The whole row is written in one statement. If it fails, no limit control runs and the
		' function returns -5.
		CmnInsertProcessData.Execute()
		
		On Error GoTo ProcessDataWriteError_InsertLimitControl
		
		
		'! Update Limit Control
		CmnInsertLimitControl.let_ActiveConnection(Con)
		CmnInsertLimitControl.CommandType = 1
		' Although CommandType is 1, each Execute below passes adCmdStoredProc in its options. The
		' four appended parameters follow the procedure's positional order.
		CmnInsertLimitControl.CommandText = "ProcLimitControl"
		CmnInsertLimitControl.Parameters.Append(CmnInsertLimitControl.CreateParameter("@TagName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 80))
		CmnInsertLimitControl.Parameters.Append(CmnInsertLimitControl.CreateParameter("@TagValue", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput))
		CmnInsertLimitControl.Parameters.Append(CmnInsertLimitControl.CreateParameter("@Status", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput))
		CmnInsertLimitControl.Parameters.Append(CmnInsertLimitControl.CreateParameter("@DeviceListId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput))
		CmnReadDeviceList.let_ActiveConnection(Con)
		CmnReadDeviceList.CommandType = 1
		AllLimitTag = ""
		AllLimit = False
		mWriteDeviceListCount = 0
		Dim Valmp As Integer
		Valmp = 1
		' At most one device list per tag can be collected, so mTagCount slots are reserved here;
		' unused slots are trimmed after the loop.
		ReDim mWriteDeviceList(mTagCount)
		For cnt = 1 To mTagCount
			' Only numeric values are limit-checked, because the value is passed as a Double.
			If VarType(mTagValue(cnt)) <> VariantType.String Then
				CmnInsertLimitControl.Parameters("@TagName").Value = mTagName(cnt)
				CmnInsertLimitControl.Parameters("@TagValue").Value = CDbl(mTagValue(cnt))
				CmnInsertLimitControl.Execute( , , ADODB.ExecuteOptionEnum.adExecuteNoRecords + ADODB.CommandTypeEnum.adCmdStoredProc)
				retCode = CmnInsertLimitControl.Parameters("@Status").Value
				DeviceListId = CmnInsertLimitControl.Parameters("@DeviceListId").Value
				' If several tags return -2, AllLimitTag keeps the last one, but the return code
				' is -7 either way.
				If retCode = -2 Then
					AllLimit = True
					AllLimitTag = mTagName(cnt)
				End If
				' Statuses 1, 2 and -2 request device writes from the list identified by
				' @DeviceListId; any other status adds nothing.
				If retCode = 1 Or retCode = 2 Or retCode = -2 Then
					'Get setdb device
					CmnReadDeviceList.CommandText = "SELECT * FROM T_DeviceList WHERE ID = " & DeviceListId
					Rs.Open(CmnReadDeviceList, , 0, 1)
					DeviceCount = 0
					' The rows are counted first so the device array can be sized, then the
					' recordset is rewound to read them.
					Do While Rs.EOF = False
						DeviceCount = DeviceCount + 1
						Rs.MoveNext()
					Loop 
					If DeviceCount <> 0 Then
						Rs.MoveFirst()
						Dim ReDevice(DeviceCount) As clsDeviceInfo
						For cn = 1 To DeviceCount
							ReDeviceInfo = New clsDeviceInfo
							With ReDeviceInfo
								.StationName = Rs.Fields("StationName").Value
								.EquipmentName = Rs.Fields("EquipmentName").Value
								.DeviceAddress = Rs.Fields("DeviceAddress").Value
								.DataType = Rs.Fields("DataType").Value
								' Normalizes the capitalization read from T_DeviceList to the
								' UnSigned spelling used by the type names in this class.
								If .DataType = "16Bit(Unsigned)" Then .DataType = "16Bit(UnSigned)"
								If .DataType = "32Bit(Unsigned)" Then .DataType = "32Bit(UnSigned)"
								If .DataType = "8Bit(Unsigned)" Then .DataType = "8Bit(UnSigned)"
								' Only String devices take a length from the Count field; every
								' other type writes a single value.
								If .DataType = "String" Then
									.Count = Rs.Fields("Count").Value
								Else
									.Count = 1
								End If
								' Statuses 1 and -2 write the stored device value, while status 2
								' writes a reset value: "" for strings and "0" otherwise.
								If retCode = 1 Or retCode = -2 Then
									.Value = Rs.Fields("Value").Value
								Else
									If .DataType = "String" Then
										.Value = ""
									Else
										.Value = "0"
									End If
								End If
							End With
							ReDevice(cn) = ReDeviceInfo
							Rs.MoveNext()
						Next cn
						mWriteDeviceListCount = mWriteDeviceListCount + 1
						' Each hit is stored in the next slot from 1, so WriteDeviceList(1) to
						' WriteDeviceList(WriteDeviceListCount) are the device lists in tag order.
						mWriteDeviceList(mWriteDeviceListCount) = VB6.CopyArray(ReDevice)
					End If
					Rs.Close()
				End If
			End If
		Next cnt
		
		' Shrinks the list to the hits found; with none, only the unused slot 0 remains.
		ReDim Preserve mWriteDeviceList(mWriteDeviceListCount)
		
		' An all-limit status (-7) takes precedence over values that did not fit a column (-9).
		' The row is already inserted in both cases.
		If AllLimit = True Then
			ReDim ErrParam(0)
			ErrParam(0) = AllLimitTag
			Call SetLastError(&HC0B0067E, ErrParam)
			ProcessDataWrite = -7
		Else
			If OffLimitTag <> "" Then
				ReDim ErrParam(1)
				ErrParam(0) = ProcessDataPrefix
				ErrParam(1) = OffLimitTag
				Call SetLastError(&HC0B00685, ErrParam)
				ProcessDataWrite = -9
			Else
				ProcessDataWrite = 0
			End If
		End If
		
		CmnColumn = Nothing
		CmnCreateTable = Nothing
		CmnGetColumnInfo = Nothing
		CmnAddColumn = Nothing
		CmnInsertProcessData = Nothing
		CmnInsertLimitControl = Nothing
		CmnReadDeviceList = Nothing
		Rs = Nothing
		
		Exit Function
' Each handler releases the commands, closes the recordset if it is still open, reports through
' SetLastError, copies Err.Description to ErrMsg and returns its stage's code.
ProcessDataWriteError: 
		ProcessDataPrefix = ""
		CmnColumn = Nothing
		CmnCreateTable = Nothing
		CmnGetColumnInfo = Nothing
		CmnAddColumn = Nothing
		CmnInsertProcessData = Nothing
		CmnInsertLimitControl = Nothing
		CmnReadDeviceList = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		
		ReDim ErrParam(0)
		ErrParam(0) = ProcessDataPrefix
		Call SetLastError(&HC0B00678, ErrParam)
		ErrMsg = Err.Description
		ProcessDataWrite = -1
		Exit Function
ProcessDataWriteError_CreateTable: 
		CmnColumn = Nothing
		CmnCreateTable = Nothing
		CmnGetColumnInfo = Nothing
		CmnAddColumn = Nothing
		CmnInsertProcessData = Nothing
		CmnInsertLimitControl = Nothing
		CmnReadDeviceList = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		
		ReDim ErrParam(0)
		ErrParam(0) = ProcessDataPrefix
		Call SetLastError(&HC0B00679, ErrParam)
		ErrMsg = Err.Description
		ProcessDataWrite = -2
		Exit Function
ProcessDataWriteError_GetColumn: 
		CmnColumn = Nothing
		CmnCreateTable = Nothing
		CmnGetColumnInfo = Nothing
		CmnAddColumn = Nothing
		CmnInsertProcessData = Nothing
		CmnInsertLimitControl = Nothing
		CmnReadDeviceList = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		ReDim ErrParam(0)
		ErrParam(0) = ProcessDataPrefix
		Call SetLastError(&HC0B0067A, ErrParam)
		ErrMsg = Err.Description
		ProcessDataWrite = -3
		Exit Function
ProcessDataWriteError_AddColumn: 
		sql_Renamed = ""
		CmnColumn = Nothing
		CmnCreateTable = Nothing
		CmnGetColumnInfo = Nothing
		CmnAddColumn = Nothing
		CmnInsertProcessData = Nothing
		CmnInsertLimitControl = Nothing
		CmnReadDeviceList = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		ReDim ErrParam(1)
		ErrParam(0) = ProcessDataPrefix
		ErrParam(1) = sql_Renamed
		Call SetLastError(&HC0B0067B, ErrParam)
		ErrMsg = Err.Description
		ProcessDataWrite = -4
		Exit Function
ProcessDataWriteError_InsertProcessData: 
		CmnColumn = Nothing
		CmnCreateTable = Nothing
		CmnGetColumnInfo = Nothing
		CmnAddColumn = Nothing
		CmnInsertProcessData = Nothing
		CmnInsertLimitControl = Nothing
		CmnReadDeviceList = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		ReDim ErrParam(1)
		ErrParam(0) = ProcessDataPrefix
		ErrParam(1) = sql_Renamed
		Call SetLastError(&HC0B0067C, ErrParam)
		ErrMsg = Err.Description
		ProcessDataWrite = -5
		Exit Function
ProcessDataWriteError_InsertLimitControl: 
		CmnColumn = Nothing
		CmnCreateTable = Nothing
		CmnGetColumnInfo = Nothing
		CmnAddColumn = Nothing
		CmnInsertProcessData = Nothing
		CmnInsertLimitControl = Nothing
		CmnReadDeviceList = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		ReDim ErrParam(1)
		' cnt is the index of the tag whose limit call failed, so that tag's name and value are
		' reported; when cnt is 0, blanks are sent.
		If cnt = 0 Then
			ErrParam(0) = ""
			ErrParam(1) = ""
		Else
			ErrParam(0) = mTagName(cnt)
			ErrParam(1) = VB6.Format(mTagValue(cnt))
		End If
		Call SetLastError(&HC0B0067D, ErrParam)
		ErrMsg = Err.Description
		ProcessDataWrite = -6
	End Function
	
	''' <summary>
	''' Default property: returns the clsDeviceInfo array collected for the Index-th limit hit.
	''' Valid indexes run from 1 to WriteDeviceListCount after ProcessDataWrite.
	''' </summary>
	Default Friend ReadOnly Property WriteDeviceList(ByVal Index As Integer) As clsDeviceInfo()
		Get
			WriteDeviceList = mWriteDeviceList(Index)
		End Get
	End Property
	
	''' <summary>
	''' Number of device lists collected by the last ProcessDataWrite; TagNameValueClear resets it
	''' to 0.
	''' </summary>
	Public ReadOnly Property WriteDeviceListCount() As Integer
		Get
			WriteDeviceListCount = mWriteDeviceListCount
		End Get
	End Property
End Class
