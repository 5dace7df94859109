''' <summary>
''' Return code and station types the alarm action compares against.
''' </summary>
Module modProCfAlarmDef
	Public Enum CfAlarmErr
		E_NOERR = 0
	End Enum

	' Station types as the NPX project reports them: 0 none (Pro-Server), 2 GP.
	Public Enum NodeType
		NodeType_None = 0
		NodeType_P = 2
	End Enum
End Module
