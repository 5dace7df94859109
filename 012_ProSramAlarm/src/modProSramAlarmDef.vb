''' <summary>
''' Station types the SRAM alarm sheet compares against: unknown (0) and GP (2).
''' </summary>
Module modProSramAlarmDef
	Public Enum ENodeType
		NPXNODETYPE_UNKNOWN = 0
	End Enum

	Public Enum NodeTypeConstants
		NODETYPE_PLC_GP = 2
	End Enum
End Module
