''' <summary>
''' Status codes for reading an XML file; zero is success, failures are negative.
''' </summary>
Public Enum ResponsIOXml
    FileNotExist = -1
    FileVersionError = -2
    FileOK = 0
    FileGetError = -3
End Enum
