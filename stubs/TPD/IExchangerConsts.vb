' Stand-in for the host's TPD type library: IExchangerConsts (the exchanger flag constants the callers use).
Public Enum IExchangerConsts
    EX_Heating_Only = 512
End Enum
