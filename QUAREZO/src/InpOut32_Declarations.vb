''' <summary>
''' Exposes inpout32.dll's Inp32 and Out32 as Inp and LPTOutput, reading and writing port values by
''' address.
''' </summary>
Module InpOut32_Declarations
    Declare Function Inp Lib "inpout32.dll" _
Alias "Inp32" (ByVal PortAddress As Short) _
As Short
    Declare Sub LPTOutput Lib "inpout32.dll" _
Alias "Out32" (ByVal PortAddress As Short, _
ByVal Value As Short)

End Module
