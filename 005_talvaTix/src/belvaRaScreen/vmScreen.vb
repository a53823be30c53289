' Declares numbered codes for display kinds and delivery protocols, each counting up from zero,
' plus an alias enum that reuses three display codes.
Namespace belvaRaScreen
    Enum TerminalType
        vmRoomDisplay = 0
        vmPublicDisplay
        vmExternDisplay
        vmClusterDisplay
        vmGroupDisplay
        vmVirtualDisplay
    End Enum

    Enum eProtocol
        vmFTP = 0
        vmSMILad
        vmUNC
        vmMoDi
        vmSMILre
        vmLCtag
        vmHTML5
    End Enum

    ' NVTerminal.TerminalType values under the names Displays uses.
    Enum NVTerminalTypes
        TerminalPhone = TerminalType.vmRoomDisplay
        PublicDisplay = TerminalType.vmPublicDisplay
        ''' <summary>
        ''' Group takes vmGroupDisplay's value, 4.
        ''' </summary>
        Group = TerminalType.vmGroupDisplay
    End Enum
End Namespace
