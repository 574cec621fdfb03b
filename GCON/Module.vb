' Modules of GCON that the parts import by name only; none of their members is used.

Public Module A_GCON
    Public Class clsTyp
    End Class
End Module

Public Module syEreignis
End Module

Public Module spEasyPDF
End Module

Public Module dcProcuctivity
End Module

Public Module modAPI_Funktionen
End Module

Public Module mTAPI
End Module

Public Module A_GLO
End Module

Public Module globalVBG
End Module

Public Module Z_funk
End Module

Public Module S_paras
End Module

Public Module general
End Module

Public Module ModEinleitung
End Module

Public Module GlobalVariables
End Module

Public Module Geschäftsfälle
End Module

Public Module A_LS
End Module

Public Module A_BLG
End Module
