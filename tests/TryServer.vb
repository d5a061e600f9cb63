Imports LogServices
Imports Server

''' <summary>
''' Tests.exe run as a program: a Server taken behind its licence check (ServerHarness) for trying
''' the Client here; no start of the product. Arguments: the roasters' CPU types (S7_1200, S7_300,
''' Moeller_ME, Moeller_NT; none leaves the registry as the installer left it), simulation=true
''' and admin=true as the Server takes them. The database goes to the folder the Client reads.
''' </summary>
Module TryServer
    Sub Main(ByVal Args() As String)
        Dim CpuTypes() As Common.tCpuType = Args.Where(Function(A) Not A.Contains("=")).Select(Function(A) CType([Enum].Parse(GetType(Common.tCpuType), A), Common.tCpuType)).ToArray
        If CpuTypes.Length > 0 Then ServerHarness.ConfigureRoasters(CpuTypes)
        Dim ClientsFolder As String = DatabaseDefs.DbDstFolder
        AddHandler Server.My.MyProject.Forms.frmMain.Load, Sub()
                                                              IO.Directory.CreateDirectory(ClientsFolder)
                                                              DatabaseDefs.DbDstFolder = ClientsFolder
                                                          End Sub
        Application.Run(ServerHarness.StartBehindLicence(Admin:=Args.Contains("admin=true")))
    End Sub
End Module
