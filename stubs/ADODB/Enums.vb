' Stand-in for the ADODB COM interop (ADO 2.x): the enums the code names, with ADO's values.
Namespace ADODB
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

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
        adStateConnecting = 2
        adStateExecuting = 4
        adStateFetching = 8
    End Enum

    Public Enum EditModeEnum
        adEditNone = 0
        adEditInProgress = 1
        adEditAdd = 2
        adEditDelete = 4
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

    Public Enum ConnectOptionEnum
        adConnectUnspecified = -1
        adAsyncConnect = 16
    End Enum

    ''' <summary>
    ''' ADO's ExecuteOptionEnum also has adAsyncFetchNonBlocking (64), which this stub cannot name.
    ''' </summary>
    Public Enum ExecuteOptionEnum
        adOptionUnspecified = -1
        adAsyncExecute = 16
        adAsyncFetch = 32
        adExecuteNoRecords = 128
    End Enum

    Public Enum ParameterDirectionEnum
        adParamUnknown = 0
        adParamInput = 1
        adParamOutput = 2
        adParamInputOutput = 3
        adParamReturnValue = 4
    End Enum

    ''' <summary>
    ''' ADO's SchemaEnum has many more schema kinds, such as catalogs, indexes and procedures; this
    ''' stub can name only the column and table schemas.
    ''' </summary>
    Public Enum SchemaEnum
        adSchemaColumns = 4
        adSchemaTables = 20
    End Enum

    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adDouble = 5
        adCurrency = 6
        adDate = 7
        adBSTR = 8
        adBoolean = 11
        adVariant = 12
        adDecimal = 14
        adTinyInt = 16
        adUnsignedTinyInt = 17
        adBigInt = 20
        adGUID = 72
        adBinary = 128
        adChar = 129
        adWChar = 130
        adNumeric = 131
        adDBDate = 133
        adDBTime = 134
        adDBTimeStamp = 135
        adVarChar = 200
        adLongVarChar = 201
        adVarWChar = 202
        adLongVarWChar = 203
        adVarBinary = 204
        adLongVarBinary = 205
    End Enum
End Namespace
