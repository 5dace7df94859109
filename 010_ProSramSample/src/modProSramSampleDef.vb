''' <summary>
''' Return codes and error codes of the SRAM sampling action.
''' </summary>
Module modProSramSampleDef
	Public Const ERR_SUCCESS As Short = 0
	Public Const ERR_FAILURE As Short = -1

	' A temporary file could not be read, or the save procedure failed.
	Public Enum ProSramErrCode
		ErrFileOpen = &HC0B00650
		ErrExcuteStProc = &HC0B00651
	End Enum
End Module
