' Stands in for the ADODB COM library: the enumerations the project uses, with ADO's values.
Public Enum ObjectStateEnum
    adStateClosed = 0
    adStateOpen = 1
End Enum

Public Enum CommandTypeEnum
    adCmdUnspecified = -1
    adCmdText = 1
    adCmdTable = 2
    adCmdStoredProc = 4
    adCmdUnknown = 8
    adCmdFile = 256
    adCmdTableDirect = 512
End Enum

''' <summary>
''' Only two of ADO's execute options are here; ADO also has adAsyncExecute (16) and its other
''' asynchronous and fetch options.
''' </summary>
Public Enum ExecuteOptionEnum
    adOptionUnspecified = -1
    adExecuteNoRecords = 128
End Enum

Public Enum CursorTypeEnum
    adOpenUnspecified = -1
    adOpenForwardOnly = 0
    adOpenKeyset = 1
    adOpenDynamic = 2
    adOpenStatic = 3
End Enum

Public Enum LockTypeEnum
    adLockUnspecified = -1
    adLockReadOnly = 1
    adLockPessimistic = 2
    adLockOptimistic = 3
    adLockBatchOptimistic = 4
End Enum

Public Enum IsolationLevelEnum
    adXactUnspecified = -1
    adXactChaos = 16
    adXactReadUncommitted = 256
    adXactBrowse = 256
    adXactReadCommitted = 4096
    adXactCursorStability = 4096
    adXactRepeatableRead = 65536
    adXactSerializable = 1048576
    adXactIsolated = 1048576
End Enum

Public Enum DataTypeEnum
    adEmpty = 0
    adSmallInt = 2
    adInteger = 3
    adSingle = 4
    adDouble = 5
    adDate = 7
    adBoolean = 11
    adVariant = 12
    adBigInt = 20
    adBinary = 128
    adChar = 129
    adWChar = 130
    adDBTimeStamp = 135
    adVarChar = 200
    adLongVarChar = 201
    adVarWChar = 202
    adLongVarWChar = 203
    adVarBinary = 204
    adLongVarBinary = 205
End Enum

Public Enum ParameterDirectionEnum
    adParamUnknown = 0
    adParamInput = 1
    adParamOutput = 2
    adParamInputOutput = 3
    adParamReturnValue = 4
End Enum

Public Enum EditModeEnum
    adEditNone = 0
    adEditInProgress = 1
    adEditAdd = 2
End Enum
