Partial Public Module modP2ADataGlobal
End Module
