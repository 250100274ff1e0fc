' Defines the result codes that initconnection returns to callers.
#Region "Imports"
Imports zalmeno.QBox.QBox30
#End Region


Partial Public MustInherit Class QBoxCtrl
    Public Enum enInitResponse As Byte
        qboxFound = 0
        qboxNotFound = 1
        qboxWrongType = 2
        undefined = 3
    End Enum

End Class
