Module Util01Net

    Public Function GetSerialHD2(ByVal Unita As String) As String

        Dim SerialHD As String = ""

        Dim objDrive As Object
        objDrive = GetObject("WinMgmts::Win32_LogicalDisk='C:'")
        MsgBox(GetObject("WinMgmts::Win32_LogicalDisk='C:'"), MsgBoxStyle.OkOnly, "VolumeSerialNumber")

        GetSerialHD2 = SerialHD

    End Function
   
    Public Class Parametro
        ' Variabili private, utilizzate per memorizzare i dati 
        ' dell'oggetto.
        Private MyID As Integer
        Private MyNome As String
        ' Il costruttore prevede due parametri.
        Public Sub New(ByVal strNome As String, ByVal intID As Integer)
            MyID = intID
            MyNome = strNome
        End Sub

        ' Una coppia di procedure di proprietà consente di accedere ai 
        ' dati dell'oggetto.
        Public ReadOnly Property Id() As Integer
            Get
                Return MyID
            End Get
        End Property

        Public ReadOnly Property Nome() As String
            Get
                Return MyNome
            End Get
        End Property

        ' L'override del metodo ToString consente di specificare il 
        ' comportamento predefinito dell'oggetto.
        Public Overrides Function ToString() As String
            Return MyNome
        End Function
    End Class

    Public Class ParametroStr
        ' Variabili private, utilizzate per memorizzare i dati 
        ' dell'oggetto.
        Private MyID As String
        Private MyNome As String
        ' Il costruttore prevede due parametri.
        Public Sub New(ByVal strNome As String, ByVal intID As String)
            MyID = intID
            MyNome = strNome
        End Sub

        ' Una coppia di procedure di proprietà consente di accedere ai 
        ' dati dell'oggetto.
        Public ReadOnly Property Id() As String
            Get
                Return MyID
            End Get
        End Property

        Public ReadOnly Property Nome() As String
            Get
                Return MyNome
            End Get
        End Property

        ' L'override del metodo ToString consente di specificare il 
        ' comportamento predefinito dell'oggetto.
        Public Overrides Function ToString() As String
            Return MyNome
        End Function
    End Class

End Module
