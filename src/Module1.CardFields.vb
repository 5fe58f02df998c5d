Partial Module Module1
    Public Flag As Boolean

    ' Description Of Variable
    ' Respons 2byte status
    Public Rlen As String
    Public RCardSno As String

    Public RCardSnosv As String
    Public RCardSnonama As String
    ''' <summary>
    ''' Two bytes, indexes 0 and 1.
    ''' </summary>
    Public bRAidsv(1) As Byte  'rID  
    
    Public sendlen As Integer
    ' Send Buffer
    Public rfiddata As String = ""
    Public bHolt(12) As Byte    '2009.12.02
    Public wsw As Integer = 0
    Public sw As Integer = 0
End Module
