Option Strict Off
Option Explicit On 

Imports System.ServiceProcess.ServiceBase
Imports reportNotify
Imports dbVortex.clsVortexDB
Imports System.Data.SqlClient
Imports System.Timers
Imports System.ServiceProcess
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Net.Sockets
Imports System.Management
Imports lfClasses
Imports lfPasswordClass.clsPWD


Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase
    Dim dataSet As DataSet
    Friend WithEvents VbChartWin1 As SolvoTro.IxsaVex.Charting.VBChartWin
    Friend WithEvents VbChartWin3 As SolvoTro.IxsaVex.Charting.VBChartWin
    Dim arrConfigs As Array
    Dim DSN As String ' WEB
    Dim DSN5 As String '200502
    ''' <summary>
    ''' Each of these schedule fields starts at the moment of construction, so it already lies at or
    ''' before the current time when the service begins running.
    ''' </summary>
    Dim dtNextDeleteByFilter As Date = Now
    Dim dtNextDeleteCurrentEvents As Date = Now
    Dim dtNextDeleteCurrentLogins As Date = Now
    Dim dtNextDeleteArchiveEvents As Date = Now
    Dim dtNextDeleteArchiveLogins As Date = Now
    Dim dtNextGroomEvents As Date = Now
    Dim dtNextGroomLogins As Date = Now
    Dim dtNextGetStats As Date = Now
    Dim dtGlobalNextThresholdTime As Date = Now
    Dim dtAgentTrack As Date = Now
    Dim dtClientLicenseCheck As Date = Now

    Dim strBadAgents As String = ","
    Dim intGlobalLastID As Long = 0

    Dim intOKProcess As Short
    Dim strDBArchiveName As String

    Dim strVKey As String
    Dim intShrink As Integer = 0

    ''' <summary>
    ''' These step fields start at midnight of the following day: DateAdd adds one day and .Date
    ''' drops the time part, so construction at 14:30 gives 00:00 of the next day.
    ''' </summary>
    Dim dtStepA As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStepA2 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStepB As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStepC As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStepD As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date

    Dim dtStep1 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStep2 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStep3 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStep4 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStep5 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStep6 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStep6B As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStep7 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStep8 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim dtStep9 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, Now).Date
    Dim intRunOnce As Short = 0
    Dim intRunOnce2 As Short = 0
    Dim int41 As Short = 1
    ''' <summary>
    ''' With no initializer this holds the default Date, the minimum value, which is earlier than
    ''' any real timestamp.
    ''' </summary>
    Dim dtNextServiceAccounts As Date
    Dim dtNextIPRefresh As Date = Now
    Dim dtNextSpaceCheck As Date = Now

    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread, so its handler runs off the
    ''' service's own thread.
    ''' </summary>
    Protected tmrMain As System.Timers.Timer

    ''' <summary>
    ''' ServiceBase.Run hands this instance to the Service Control Manager and blocks until the
    ''' service stops, so start and stop requests arrive through the overridden handlers rather than
    ''' through code in Main.
    ''' </summary>
    <System.STAThread()> _
    Shared Sub Main()
        System.ServiceProcess.ServiceBase.Run(New lfController)
    End Sub
    ''' <summary>
    ''' The constructor only creates the timer; handlers are attached and the timer is started
    ''' later, in OnStart.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This lets the Service Control Manager send pause and continue commands to this service.
        Me.CanPauseAndContinue = True

        Me.ServiceName = "lfController"

        tmrMain = New System.Timers.Timer()

        'This call is required by the Windows.Forms Component Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Wiring the handlers here means no Elapsed event can fire before the service has been
    ''' started.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        AddHandler tmrMain.Elapsed, AddressOf Me.tmrMain_Elapsed
        AddHandler tmrMain.Disposed, AddressOf Me.tmrMain_Disposed
        ' 5000 ms gives a tick every 5 seconds, repeating because AutoReset defaults to True;
        ' ticks may overlap if a handler runs longer than that.
        tmrMain.Interval = 5000
        tmrMain.Enabled = True

    End Sub

End Class
