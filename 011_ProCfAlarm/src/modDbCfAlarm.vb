' Sends a CSV file's raw bytes to the stored procedure ProcCfAlarmSave over the connection held by
' modDbAccess, together with a date-format ID looked up for the station and block. DbCfAlarmSave
' runs three stages in order: the date-format lookup, a whole-file read, and then the procedure
' call. The command timeout grows with the number of lines in the file. Each stage has its own On
' Error handler, which passes an error code and arguments to SetLastError, copies Err.Description
' into ErrMsg and returns -3, -1 or -2. Success returns 0.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility

Module modDbCfAlarm
	
	Function DbCfAlarmSave(ByRef ActionId As String, ByRef StationName As String, ByRef Block As Short, ByRef CsvPath As String, ByRef ErrMsg As String, ByRef SQLTimeout As Integer, ByRef modDbAccess As modDbAccess) As Object
		
		' Message arguments for SetLastError; each error handler resizes this array to hold the
		' values that its failure reports.
		Dim Args() As String
		Dim FF As Integer
		Dim FileLen As Integer
		Dim Csv() As Byte
        ' Tells the open-failure handler whether FF still holds an open file that it must close.
        Dim FileOpened As Boolean = False
		Dim DateFormatId As Short
		
		Dim CellName As String
		Dim hStationName As IntPtr
		
		
		ErrMsg = ""
		
		' Block is appended to "Z", so Block 3 gives "Z3", which goes with the station name to the
		' date-format lookup.
		CellName = "Z" & Block
		
		On Error GoTo ERR_0511_DateFormat_GetDateFormatId
		' The station name is copied into unmanaged ANSI memory for the native call; it is freed
		' below on success and in the GetDateFormatId handler on failure.
		hStationName = Marshal.StringToHGlobalAnsi(StationName)
		Call EasyGetCsvDateFormatA(hStationName, CellName, DateFormatId)
		Marshal.FreeHGlobal(hStationName)
		On Error GoTo 0
		
		
		On Error GoTo ERR_0511_DateFormat_CsvPathOpen
		FF = FreeFile()
		FileOpen(FF, CsvPath, OpenMode.Binary, OpenAccess.Read)
		FileOpened = True
		
		FileLen = LOF(FF)
		' An empty file is treated like an open failure, so it also returns -1.
		If FileLen <= 0 Then
			GoTo ERR_0511_DateFormat_CsvPathOpen
		End If
		
		' The buffer is sized to the exact file length so that FileGet fills it with the whole
		' file in one read.
		ReDim Csv(FileLen - 1)
		FileGet(FF, Csv)
		FileClose(FF)
        FileOpened = False

        'VB2022対応 START
		Dim sProc As String
		Dim objCmd As ADODB.Command
		Dim nRec As Integer
		Dim nStep As Integer
		Dim nTime As Integer

		' Counts carriage returns (byte 13) from index 1 onward; each one after the third adds
		' SQLTimeout seconds to the command timeout.
		nRec = 1
		nStep = 0
		nTime = 0
		Do Until nRec = FileLen
			If Csv(nRec) = 13 Then
				nStep = nStep + 1
				' Checked before adding so nTime never exceeds 32767; with SQLTimeout 30 and nTime
				' 32760, the remaining 7 is below 30, so nTime becomes 32767 and counting stops.
				If 32767 - nTime < SQLTimeout Then
					nTime = 32767
					Exit Do
				End If
				If nStep > 3 Then
					nTime = nTime + SQLTimeout
				End If
			End If
			nRec = nRec + 1
		Loop
		' Files with three or fewer carriage returns fall back to SQLTimeout; with SQLTimeout 30,
		' five carriage returns give 60.
		If nTime = 0 Then
			nTime = SQLTimeout
		End If

		' From here on, any failure, including the Execute call, goes to the handler that returns
		' -2.
		On Error GoTo ERR_0511_DateFormat_ProcCfAlarmSave
        sProc = "ProcCfAlarmSave"
		' Every parameter appended below is an input (direction 1); the CSV bytes go as one binary
		' value sized to the whole buffer.
		objCmd = New ADODB.Command

		'UPGRADE_WARNING: オブジェクト objCmd.ActiveConnection には標準の設定プロパティがあります。ステートメントを変更します。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.ActiveConnection = modDbAccess.Con
		'UPGRADE_WARNING: オブジェクト objCmd.CommandText には標準の設定プロパティがあります。ステートメントを変更します。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.CommandText = sProc
		'UPGRADE_WARNING: オブジェクト objCmd.CommandTimeout の既定プロパティを解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.CommandTimeout = nTime
		
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters.Append をプロパティの取得としてステートメント内で使用することはできません。
		objCmd.Parameters.Append(objCmd.CreateParameter("@ActionID", 200, 1, 8000))
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters().Value に、標準の設定プロパティがありました。ステートメントを修正してください。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		'UPGRADE_WARNING: オブジェクト objCmd.CreateParameter の既定プロパティを解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.Parameters("@ActionID").Value = ActionId
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters.Append をプロパティの取得としてステートメント内で使用することはできません。
		objCmd.Parameters.Append(objCmd.CreateParameter("@StationName", 200, 1, 8000))
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters().Value に、標準の設定プロパティがありました。ステートメントを修正してください。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		'UPGRADE_WARNING: オブジェクト objCmd.CreateParameter の既定プロパティを解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.Parameters("@StationName").Value = StationName
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters.Append をプロパティの取得としてステートメント内で使用することはできません。
		objCmd.Parameters.Append(objCmd.CreateParameter("@Block", 3, 1))
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters().Value に、標準の設定プロパティがありました。ステートメントを修正してください。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		'UPGRADE_WARNING: オブジェクト objCmd.CreateParameter の既定プロパティを解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.Parameters("@Block").Value = Block
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters.Append をプロパティの取得としてステートメント内で使用することはできません。
		objCmd.Parameters.Append(objCmd.CreateParameter("@csv", 204, 1, UBound(Csv) - LBound(Csv) + 1))
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters().Value に、標準の設定プロパティがありました。ステートメントを修正してください。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		'UPGRADE_WARNING: オブジェクト objCmd.CreateParameter の既定プロパティを解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.Parameters("@csv").Value = Csv
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters.Append をプロパティの取得としてステートメント内で使用することはできません。
		objCmd.Parameters.Append(objCmd.CreateParameter("@SQLTimeout", 3, 1))
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters().Value に、標準の設定プロパティがありました。ステートメントを修正してください。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		'UPGRADE_WARNING: オブジェクト objCmd.CreateParameter の既定プロパティを解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.Parameters("@SQLTimeout").Value = SQLTimeout
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters.Append をプロパティの取得としてステートメント内で使用することはできません。
		objCmd.Parameters.Append(objCmd.CreateParameter("@DateFormatID", 3, 1))
		'UPGRADE_WARNING: オブジェクト objCmd.Parameters().Value に、標準の設定プロパティがありました。ステートメントを修正してください。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		'UPGRADE_WARNING: オブジェクト objCmd.CreateParameter の既定プロパティを解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.Parameters("@DateFormatID").Value = DateFormatId
		
		'UPGRADE_WARNING: オブジェクト objCmd.Execute の既定プロパティを解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd.Execute(, , ADODB.CommandTypeEnum.adCmdStoredProc Or ADODB.ExecuteOptionEnum.adExecuteNoRecords)
		
        objCmd = Nothing
        'VB2022対応 END

		DbCfAlarmSave = 0
		' Exit keeps the success path from falling through into the handlers below.
		Exit Function
		
' Reports action, station, block and path, frees the unmanaged station-name copy, and returns -3.
ERR_0511_DateFormat_GetDateFormatId: 
		ReDim Args(3)
		Args(0) = ActionId
		Args(1) = StationName
		Args(2) = VB6.Format(Block)
		Args(3) = CsvPath
		Call SetLastError(&HC0B00636, Args)
		ErrMsg = Err.Description
		Marshal.FreeHGlobal(hStationName)
		DbCfAlarmSave = -3
		Exit Function
		
' Reached on open or read errors and on an empty file; closes the file if it is still open,
' reports only the path, and returns -1.
ERR_0511_DateFormat_CsvPathOpen: 
		If FileOpened = True Then
			FileClose(FF)
		End If
		ReDim Args(0)
		Args(0) = CsvPath
		Call SetLastError(&HC0B00650, Args)
		ErrMsg = Err.Description
		DbCfAlarmSave = -1
		Exit Function
		
' Drops the command reference, reports action, station, block and path, and returns -2.
ERR_0511_DateFormat_ProcCfAlarmSave: 
		'UPGRADE_NOTE: オブジェクト objCmd をガベージ コレクションが実行されるときに解放できるよう、Nothing を設定しました。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
		objCmd = Nothing
		ReDim Args(3)
		Args(0) = ActionId
		Args(1) = StationName
		Args(2) = VB6.Format(Block)
		Args(3) = CsvPath
		Call SetLastError(&HC0B00651, Args)
		ErrMsg = Err.Description
		DbCfAlarmSave = -2
		
	End Function
	
End Module
