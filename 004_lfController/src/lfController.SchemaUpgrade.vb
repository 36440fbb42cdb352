Imports System.ServiceProcess.ServiceControllerStatus
Imports System.Security.Cryptography
Imports System.ServiceProcess
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Timers
Imports Microsoft.VisualBasic
Imports System.Math
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class lfController
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Brings the main, archive, optional SQL and syslog databases to the 4.5 schema, one after
    ''' another over a single ADO connection. Every create step checks for its object first, so a
    ''' rerun only repeats the primary key rebuild on lfFilter and lfFilterCompare, which exists
    ''' only in the main database. No transaction is opened, so statements that ran before a failure
    ''' stay applied.
    ''' </summary>
    Private Function Update4dot5()
        ' The whole method is one Try block. An error in any database stops the steps for that
        ' database and for every later one.
        ' These are declared as Object so ADO is bound late through CreateObject. That needs
        ' Option Strict Off and the ADODB classes registered on the machine.
        Dim cn As Object = Nothing, rs As Object = Nothing, tbl As String, ConstraintName As String
        ' The Try starts before any ADO object exists, so a failure of CreateObject itself, for
        ' example when the ADODB classes are not registered, also ends in the Catch. At that point
        ' cn and rs may still hold the Nothing they were given in the Dim. That is why the Catch
        ' tests each one for Nothing before it reads its State.
        Try
            ' One connection object serves all four databases in turn. Each database's steps end
            ' with cn.Close, and the next begin with cn.Open on a rewritten DSN, so at most one
            ' database is open through cn at any moment. CommandTimeout is set again after every
            ' Open, so each database gets the same one-hour limit.
            cn = CreateObject("ADODB.Connection")
            ' One recordset is reused for every statement. Opening it on a statement that returns
            ' no rows leaves it closed, which is why the ALTER, CREATE and IF statements need no
            ' Close between them.
            rs = CreateObject("ADODB.Recordset")
            ' DSN must name the main database as DATABASE=lfEvents, because every later database
            ' is reached by replacing that exact text.
            cn.Open(DSN)
            ' 3600 seconds gives each command up to one hour. ADO's default of 30 seconds is short
            ' for rebuilding keys and indexes on large tables.
            cn.CommandTimeout = 3600
            'lfFilter variables
            tbl = "lfEvents"
            ' indid = 1 marks the clustered index in sysindexes, and its name is used as the name
            ' of the primary key constraint. The key on lfFilter must therefore be clustered and
            ' must be a constraint rather than a plain index, or the DROP CONSTRAINT below fails.
            rs.Open("select name from sysindexes where indid = 1 and object_name(id) = 'lfFilter'", cn)
            ' When lfFilter has no clustered index the result is empty and reading Fields(0)
            ' raises an error. The Catch then ends the upgrade before any other database is
            ' touched.
            ConstraintName = rs.Fields(0).Value
            ' The select leaves rs open on its row. It is closed so the ALTER statements can reuse
            ' it.
            rs.Close()
            ' The key is dropped first because SQL Server will not alter a column that belongs to
            ' a primary key. Brackets quote the name and each ] inside it is doubled, so a name
            ' such as a]b is sent as [a]]b] and still reads as one identifier.
            rs.Open("ALTER TABLE lfFilter DROP CONSTRAINT [" & Replace(ConstraintName, "]", "]]") & "]", cn)
            ' This runs between the drop and the re-add. Every existing ID must be non-null and
            ' fit int, or the ALTER fails. The Catch would then leave lfFilter without its key,
            ' because the drop above has already run. The column must also be NOT NULL before a
            ' primary key can be added on it.
            rs.Open("ALTER TABLE lfFilter ALTER COLUMN ID int NOT NULL", cn)
            ' The key is re-added under the same name, so the lookup above finds it again on a
            ' later run. PRIMARY KEY is clustered by default, and with the old clustered index
            ' gone it becomes indid 1 again. A rerun therefore drops and rebuilds this key once
            ' more, which on a large table runs under the one-hour timeout.
            rs.Open("ALTER TABLE lfFilter ADD CONSTRAINT [" & Replace(ConstraintName, "]", "]]") & "] PRIMARY KEY (ID)", cn)
            'lfFilterCompare variables
            rs.Open("select name from sysindexes where indid = 1 and object_name(id) = 'lfFilterCompare'", cn)
            ' Same lookup for lfFilterCompare. A failure here leaves lfFilter already rebuilt and
            ' lfFilterCompare untouched.
            ConstraintName = rs.Fields(0).Value
            ' After this close, ConstraintName holds only the lfFilterCompare key name. The
            ' lfFilter name it held before is overwritten, which does no harm because that key has
            ' already been re-added above under its own name.
            rs.Close()
            ' Same escaping and the same drop, alter and re-add order as for lfFilter.
            rs.Open("ALTER TABLE lfFilterCompare DROP CONSTRAINT [" & Replace(ConstraintName, "]", "]]") & "]", cn)
            ' Every existing ID must again be non-null and fit int. A failure here leaves
            ' lfFilterCompare without its key.
            rs.Open("ALTER TABLE lfFilterCompare ALTER COLUMN ID int NOT NULL", cn)
            ' Adding the key checks every row, so duplicate IDs also make it fail, not only nulls
            ' or values beyond int. For example, two rows with ID 5 would leave lfFilterCompare
            ' without a key after the drop above, and the Catch would then skip the archive, SQL
            ' and syslog databases. PRIMARY KEY brings back a clustered index, so the indid = 1
            ' lookup finds this same name on the next run.
            rs.Open("ALTER TABLE lfFilterCompare ADD CONSTRAINT [" & Replace(ConstraintName, "]", "]]") & "] PRIMARY KEY (ID)", cn)
            'create lfHash2 tables
            rs.Open("if OBJECT_ID('lfHash2','U') is null CREATE TABLE lfHash2(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int, RefID bigint)", cn)
            ' Neither hash table has an identity column; their IDs are supplied by the insert
            ' procedures from lfHash. OBJECT_ID with 'U' counts only an existing user table.
            rs.Open("if OBJECT_ID('lfHash2NS','U') is null CREATE TABLE lfHash2NS(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int, RefID bigint)", cn)
            'add indexes
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2_String_ind') CREATE INDEX " & tbl & "_lfHash2_String_ind ON lfHash2 (String)", cn)
            ' The index check searches sysindexes by name across the whole database, not per
            ' table, so any index already carrying this name skips the create. tbl prefixes each
            ' index name with the database name; here that gives lfEvents_lfHash2_Number_ind.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2_Number_ind') CREATE INDEX " & tbl & "_lfHash2_Number_ind ON lfHash2 (Number)", cn)
            ' In this database the index is named lfEvents_lfHash2NS_String_ind. It serves the
            ' lookup in lfinserteventlogsns2 that picks the newest lfHash2NS row whose String
            ' equals @ReHash, a select that runs once for every stored event.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2NS_String_ind') CREATE INDEX " & tbl & "_lfHash2NS_String_ind ON lfHash2NS (String)", cn)
            ' The event procedures leave Number null when a message is first stored, set it to 2
            ' on its first repeat and add one after that. A third identical message therefore
            ' leaves Number at 3. This index orders rows by that count, and rows never repeated,
            ' which hold null, sort first.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2NS_Number_ind') CREATE INDEX " & tbl & "_lfHash2NS_Number_ind ON lfHash2NS (Number)", cn)
            'create lfinserteventlogs2 if missing
            rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinserteventlogs2' AND type = 'P'", cn)
            ' The check and the CREATE are sent as separate statements because CREATE PROCEDURE
            ' must be the first statement in its batch. It cannot sit inside an IF the way the
            ' table and index steps do. A freshly opened recordset is at both BOF and EOF only
            ' when it is empty, so this branch means the procedure already exists. An existing
            ' procedure keeps its current body, even if it differs from the one below; only a
            ' missing one is created.
            If Not rs.BOF And Not rs.EOF Then
                ' The select returned a row, so the recordset is still open. It must be closed
                ' before rs is opened again, because ADO refuses Open on an open recordset.
                rs.Close()
            Else
                ' An empty result also leaves the recordset open, so it is closed here too before
                ' the CREATE runs.
                rs.Close()
                ' Creates lfinserteventlogs2. Agents are only looked up in lfAgent and never
                ' added, so an unknown FQDN stores a null Agent. Sources, user names and computers
                ' are looked up and added when missing. The newest lfHash2 row for @ReHash is
                ' reused only if its lfMessage text equals @Message. Otherwise a new message is
                ' stored, lfHash gets an empty row whose identity becomes the new lfHash2 ID, and
                ' RefID points at the message. With texts A, B, A under one ReHash, only the
                ' newest row is compared each time, so three lfMessage rows result.
                rs.Open("CREATE procedure lfinserteventlogs2" & vbCrLf _
                & vbTab & "@CorrelationID bigint," & vbCrLf _
                & vbTab & "@FQDN varchar(128)," & vbCrLf _
                & vbTab & "@Source varchar(128)," & vbCrLf _
                & vbTab & "@RecordNumber bigint," & vbCrLf _
                & vbTab & "@SorF tinyint," & vbCrLf _
                & vbTab & "@Category tinyint," & vbCrLf _
                & vbTab & "@EventID smallint," & vbCrLf _
                & vbTab & "@TimeGenerated datetime," & vbCrLf _
                & vbTab & "@TimeCollected datetime," & vbCrLf _
                & vbTab & "@UserName varchar(128)," & vbCrLf _
                & vbTab & "@Computer varchar(128)," & vbCrLf _
                & vbTab & "@Message varchar(8000)," & vbCrLf _
                & vbTab & "@Hash varchar(128)," & vbCrLf _
                & vbTab & "@ReHash varchar(128)" & vbCrLf _
                & "as" & vbCrLf _
                & vbCrLf _
                & "set nocount on" & vbCrLf _
                & "declare @FQDNId smallint" & vbCrLf _
                & "declare @SourceId smallint" & vbCrLf _
                & "declare @UserNameId int" & vbCrLf _
                & "declare @ComputerId int" & vbCrLf _
                & "declare @MessageId bigint" & vbCrLf _
                & "declare @HashId bigint" & vbCrLf _
                & "declare @ReHashId bigint" & vbCrLf _
                & "declare @Number int" & vbCrLf _
                & "declare @MessageTest varchar(8000)" & vbCrLf _
                & vbCrLf _
                & "select @FQDNId = (select ID from lfAgent where FQDN = @FQDN)" & vbCrLf _
                & vbCrLf _
                & "select @SourceId = (select ID from lfLimited where String = @Source)" & vbCrLf _
                & "if (@SourceId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@Source)" & vbCrLf _
                & vbTab & "select @SourceId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @UserNameId = (select ID from lfString where String = @UserName)" & vbCrLf _
                & "if (@UserNameId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@UserName)" & vbCrLf _
                & vbTab & "select @UserNameId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ComputerId = (select ID from lfString where String = @Computer)" & vbCrLf _
                & "if (@ComputerId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@Computer)" & vbCrLf _
                & vbTab & "select @ComputerId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ReHashId = (select top 1 ID from lfHash2 where String = @ReHash order by ID desc)" & vbCrLf _
                & "if (@ReHashId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfMessage (String) values(@Message)" & vbCrLf _
                & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash2 (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & "else" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "select @MessageId = (select RefID from lfHash2 where ID = @ReHashId)" & vbCrLf _
                & vbTab & "select @MessageTest = (select String from lfMessage where ID = @MessageId)" & vbCrLf _
                & vbTab & "if (@MessageTest is null or @MessageTest <> @Message)" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "insert into lfMessage (String) values(@Message)" & vbCrLf _
                & vbTab & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash2 (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "select @Number = (select Number from lfHash2 where ID = @ReHashId)" & vbCrLf _
                & vbTab & vbTab & "if (@Number is null)" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2 set Number = 2 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2 set Number = Number + 1 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "insert into lfHash (String) values(@Hash)" & vbCrLf _
                & "select @HashId = @@identity" & vbCrLf _
                & vbCrLf _
                & "insert into lfEventLogs (Agent,Source,IndexNumber,EntryType,Category,EventID,TimeGenerated,TimeCollected,UserName,Computer,Message,Hash,Rehash,CorrelationID) values (@FQDNId,@SourceId,@RecordNumber,@SorF,@Category,@EventID,@TimeGenerated,@TimeCollected,@UserNameId,@ComputerId,@MessageId,@HashId,@ReHashId,@CorrelationID)", cn)
            End If
            'create lfinserteventlogsns2 if missing
            rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinserteventlogsns2' AND type = 'P'", cn)
            ' Same existence test as for lfinserteventlogs2. An existing lfinserteventlogsns2
            ' keeps its current body.
            If Not rs.BOF And Not rs.EOF Then
                ' A row came back, so the procedure already exists in this database and no CREATE
                ' runs. Closing rs here, before cn is closed below, means rs starts the archive
                ' steps closed and ready for its next Open.
                rs.Close()
            Else
                ' The body below starts with set nocount on, as every procedure created in this
                ' method does. Its many inserts and updates therefore send no row-count messages
                ' back to the caller.
                rs.Close()
                ' Creates lfinserteventlogsns2 in the main database. Unlike lfinserteventlogs2, it
                ' takes the log name and category as strings and stores their lfLimited IDs.
                ' Source, log name and category strings all share lfLimited and its smallint
                ' range, so one string used in two roles gets one ID. The agent is matched in
                ' lfAgentNS by FQDN together with the log name string, not its ID. Message reuse
                ' works the same way but uses lfHash2NS and lfMessageNS, while new IDs are still
                ' drawn from lfHash. EventID is int and there is no CorrelationID. The procedure
                ' ends by writing the times, record number and @Idx back to that lfAgentNS row.
                ' With no matching row, the update changes nothing and the event keeps a null
                ' Agent.
                rs.Open("CREATE procedure lfinserteventlogsns2" & vbCrLf _
                & vbTab & "@LogDisplayName varchar(64)," & vbCrLf _
                & vbTab & "@Idx int," & vbCrLf _
                & vbTab & "@FQDN varchar(128)," & vbCrLf _
                & vbTab & "@Source varchar(128)," & vbCrLf _
                & vbTab & "@RecordNumber bigint," & vbCrLf _
                & vbTab & "@SorF tinyint," & vbCrLf _
                & vbTab & "@Category varchar(128)," & vbCrLf _
                & vbTab & "@EventID int," & vbCrLf _
                & vbTab & "@TimeGenerated datetime," & vbCrLf _
                & vbTab & "@TimeCollected datetime," & vbCrLf _
                & vbTab & "@UserName varchar(128)," & vbCrLf _
                & vbTab & "@Computer varchar(128)," & vbCrLf _
                & vbTab & "@Message varchar(8000)," & vbCrLf _
                & vbTab & "@Hash varchar(128)," & vbCrLf _
                & vbTab & "@ReHash varchar(128)" & vbCrLf _
                & "as" & vbCrLf _
                & vbCrLf _
                & "set nocount on" & vbCrLf _
                & "declare @LogDisplayNameId smallint" & vbCrLf _
                & "declare @FQDNId smallint" & vbCrLf _
                & "declare @SourceId smallint" & vbCrLf _
                & "declare @CategoryId smallint" & vbCrLf _
                & "declare @UserNameId int" & vbCrLf _
                & "declare @ComputerId int" & vbCrLf _
                & "declare @MessageId bigint" & vbCrLf _
                & "declare @HashId bigint" & vbCrLf _
                & "declare @ReHashId bigint" & vbCrLf _
                & "declare @Number int" & vbCrLf _
                & "declare @MessageTest varchar(8000)" & vbCrLf _
                & vbCrLf _
                & "select @LogDisplayNameId = (select ID from lfLimited where String = @LogDisplayName)" & vbCrLf _
                & "if (@LogDisplayNameId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@LogDisplayName)" & vbCrLf _
                & vbTab & "select @LogDisplayNameId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @FQDNId = (select ID from lfAgentNS where FQDN = @FQDN and LogDisplayName = @LogDisplayName)" & vbCrLf _
                & vbCrLf _
                & "select @SourceId = (select ID from lfLimited where String = @Source)" & vbCrLf _
                & "if (@SourceId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@Source)" & vbCrLf _
                & vbTab & "select @SourceId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @CategoryId = (select ID from lfLimited where String = @Category)" & vbCrLf _
                & "if (@CategoryId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@Category)" & vbCrLf _
                & vbTab & "select @CategoryId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @UserNameId = (select ID from lfString where String = @UserName)" & vbCrLf _
                & "if (@UserNameId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@UserName)" & vbCrLf _
                & vbTab & "select @UserNameId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ComputerId = (select ID from lfString where String = @Computer)" & vbCrLf _
                & "if (@ComputerId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@Computer)" & vbCrLf _
                & vbTab & "select @ComputerId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ReHashId = (select top 1 ID from lfHash2NS where String = @ReHash order by ID desc)" & vbCrLf _
                & "if (@ReHashId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash2NS (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & "else" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "select @MessageId = (select RefID from lfHash2NS where ID = @ReHashId)" & vbCrLf _
                & vbTab & "select @MessageTest = (select String from lfMessageNS where ID = @MessageId)" & vbCrLf _
                & vbTab & "if (@MessageTest is null or @MessageTest <> @Message)" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                & vbTab & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash2NS (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "select @Number = (select Number from lfHash2NS where ID = @ReHashId)" & vbCrLf _
                & vbTab & vbTab & "if (@Number is null)" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2NS set Number = 2 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2NS set Number = Number + 1 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "insert into lfHash (String) values(@Hash)" & vbCrLf _
                & "select @HashId = @@identity" & vbCrLf _
                & vbCrLf _
                & "insert into lfEventLogsNS (Agent,LogDisplayName,Source,IndexNumber,EntryType,Category,EventID,TimeGenerated,TimeCollected,UserName,Computer,Message,Hash,Rehash) values (@FQDNId,@LogDisplayNameId,@SourceId,@RecordNumber,@SorF,@CategoryId,@EventID,@TimeGenerated,@TimeCollected,@UserNameId,@ComputerId,@MessageId,@HashId,@ReHashId)" & vbCrLf _
                & vbCrLf _
                & "update lfAgentNS set LastInsert = @TimeGenerated, LastContact = @TimeCollected, RecordNumber = @RecordNumber, Idx = @Idx where FQDN = @FQDN and LogDisplayName = @LogDisplayName", cn)
            End If
            ' ADO will not open a connection that is already open, so it is closed before being
            ' pointed at the next database.
            cn.Close()
            'Events Archive variables
            cn.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsArchive"))
            ' The archive also gets the syslog hash tables and lfinsertsyslog2, but its lfFilter
            ' keys are not rebuilt. If DSN does not contain the text DATABASE=lfEvents, Replace
            ' returns it unchanged and these steps run against the main database again.
            cn.CommandTimeout = 3600
            'lfHash2 variables
            tbl = "lfEventsArchive"
            'add tables
            rs.Open("if OBJECT_ID('lfHash2','U') is null CREATE TABLE lfHash2(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int, RefID bigint)", cn)
            ' Same definition as in the main database, so the insert procedures find the same
            ' columns here.
            rs.Open("if OBJECT_ID('lfHash2NS','U') is null CREATE TABLE lfHash2NS(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int, RefID bigint)", cn)
            ' lfHashSyslog has no Number column: lfinsertsyslog2 writes one row to it per stored
            ' syslog row. lfHashSyslog2 keeps one counted row per distinct Hash2.
            rs.Open("if OBJECT_ID('lfHashSyslog','U') is null CREATE TABLE lfHashSyslog(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL)", cn)
            ' Only ID is a key here, so String stays free of repeats only because lfinsertsyslog2
            ' inserts a Hash2 after its lookup has found none. That lookup is a scalar subquery,
            ' which raises an error if two rows ever share a value.
            rs.Open("if OBJECT_ID('lfHashSyslog2','U') is null CREATE TABLE lfHashSyslog2(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int)", cn)
            'add indexes
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2_String_ind') CREATE INDEX " & tbl & "_lfHash2_String_ind ON lfHash2 (String)", cn)
            ' In this database the index names carry the prefix lfEventsArchive.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2_Number_ind') CREATE INDEX " & tbl & "_lfHash2_Number_ind ON lfHash2 (Number)", cn)
            ' Named lfEventsArchive_lfHash2NS_String_ind. The existence check runs against the
            ' sysindexes of the database cn is now open on. An lfEvents_ index on the same table
            ' in the main database therefore does not count here.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2NS_String_ind') CREATE INDEX " & tbl & "_lfHash2NS_String_ind ON lfHash2NS (String)", cn)
            ' On a rerun, each IF NOT EXISTS check in this group finds its index and sends no
            ' CREATE. The archive steps then do only reads until they reach the procedure checks.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2NS_Number_ind') CREATE INDEX " & tbl & "_lfHash2NS_Number_ind ON lfHash2NS (Number)", cn)
            ' The String index serves the lookup by Hash2 that lfinsertsyslog2 runs on every
            ' insert.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHashSyslog2_String_ind') CREATE INDEX " & tbl & "_lfHashSyslog2_String_ind ON lfHashSyslog2 (String)", cn)
            ' lfinsertsyslog2 inserts Number as 1 and adds one on each repeat of a Hash2. Number
            ' therefore equals how many syslog rows that procedure has stored with that Hash2, so
            ' a message seen three times has Number 3. This index orders the rows by that count.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHashSyslog2_Number_ind') CREATE INDEX " & tbl & "_lfHashSyslog2_Number_ind ON lfHashSyslog2 (Number)", cn)
            'create lfinserteventlogs2 if missing
            rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinserteventlogs2' AND type = 'P'", cn)
            ' cn is now open on the rewritten DSN, normally the archive, so this sysobjects query
            ' sees only that database's procedures. An lfinserteventlogs2 that already exists in
            ' the main database does not stop the archive copy from being created.
            If Not rs.BOF And Not rs.EOF Then
                ' The close is needed on this path too, because the lfinserteventlogsns2 check
                ' below opens rs again.
                rs.Close()
            Else
                ' In the body below, @EventID is smallint, so the procedure accepts event IDs from
                ' -32768 to 32767, and a caller passing a larger ID gets a conversion error.
                ' lfinserteventlogsns2 takes int instead. @Category here is tinyint, so it holds 0
                ' to 255.
                rs.Close()
                ' This body matches the lfinserteventlogs2 created in the main database. A change
                ' to one of the four copies in this method reaches only that database.
                rs.Open("CREATE procedure lfinserteventlogs2" & vbCrLf _
                & vbTab & "@CorrelationID bigint," & vbCrLf _
                & vbTab & "@FQDN varchar(128)," & vbCrLf _
                & vbTab & "@Source varchar(128)," & vbCrLf _
                & vbTab & "@RecordNumber bigint," & vbCrLf _
                & vbTab & "@SorF tinyint," & vbCrLf _
                & vbTab & "@Category tinyint," & vbCrLf _
                & vbTab & "@EventID smallint," & vbCrLf _
                & vbTab & "@TimeGenerated datetime," & vbCrLf _
                & vbTab & "@TimeCollected datetime," & vbCrLf _
                & vbTab & "@UserName varchar(128)," & vbCrLf _
                & vbTab & "@Computer varchar(128)," & vbCrLf _
                & vbTab & "@Message varchar(8000)," & vbCrLf _
                & vbTab & "@Hash varchar(128)," & vbCrLf _
                & vbTab & "@ReHash varchar(128)" & vbCrLf _
                & "as" & vbCrLf _
                & vbCrLf _
                & "set nocount on" & vbCrLf _
                & "declare @FQDNId smallint" & vbCrLf _
                & "declare @SourceId smallint" & vbCrLf _
                & "declare @UserNameId int" & vbCrLf _
                & "declare @ComputerId int" & vbCrLf _
                & "declare @MessageId bigint" & vbCrLf _
                & "declare @HashId bigint" & vbCrLf _
                & "declare @ReHashId bigint" & vbCrLf _
                & "declare @Number int" & vbCrLf _
                & "declare @MessageTest varchar(8000)" & vbCrLf _
                & vbCrLf _
                & "select @FQDNId = (select ID from lfAgent where FQDN = @FQDN)" & vbCrLf _
                & vbCrLf _
                & "select @SourceId = (select ID from lfLimited where String = @Source)" & vbCrLf _
                & "if (@SourceId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@Source)" & vbCrLf _
                & vbTab & "select @SourceId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @UserNameId = (select ID from lfString where String = @UserName)" & vbCrLf _
                & "if (@UserNameId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@UserName)" & vbCrLf _
                & vbTab & "select @UserNameId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ComputerId = (select ID from lfString where String = @Computer)" & vbCrLf _
                & "if (@ComputerId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@Computer)" & vbCrLf _
                & vbTab & "select @ComputerId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ReHashId = (select top 1 ID from lfHash2 where String = @ReHash order by ID desc)" & vbCrLf _
                & "if (@ReHashId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfMessage (String) values(@Message)" & vbCrLf _
                & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash2 (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & "else" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "select @MessageId = (select RefID from lfHash2 where ID = @ReHashId)" & vbCrLf _
                & vbTab & "select @MessageTest = (select String from lfMessage where ID = @MessageId)" & vbCrLf _
                & vbTab & "if (@MessageTest is null or @MessageTest <> @Message)" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "insert into lfMessage (String) values(@Message)" & vbCrLf _
                & vbTab & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash2 (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "select @Number = (select Number from lfHash2 where ID = @ReHashId)" & vbCrLf _
                & vbTab & vbTab & "if (@Number is null)" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2 set Number = 2 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2 set Number = Number + 1 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "insert into lfHash (String) values(@Hash)" & vbCrLf _
                & "select @HashId = @@identity" & vbCrLf _
                & vbCrLf _
                & "insert into lfEventLogs (Agent,Source,IndexNumber,EntryType,Category,EventID,TimeGenerated,TimeCollected,UserName,Computer,Message,Hash,Rehash,CorrelationID) values (@FQDNId,@SourceId,@RecordNumber,@SorF,@Category,@EventID,@TimeGenerated,@TimeCollected,@UserNameId,@ComputerId,@MessageId,@HashId,@ReHashId,@CorrelationID)", cn)
            End If
            'create lfinserteventlogsns2 if missing
            rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinserteventlogsns2' AND type = 'P'", cn)
            ' If lfinserteventlogs2 was just created above, that CREATE left rs closed. If it
            ' already existed, the explicit Close did the same. Either way, this Open can reuse rs
            ' at once.
            If Not rs.BOF And Not rs.EOF Then
                ' Procedure found; closing frees rs for the lfinsertsyslog2 check that follows.
                rs.Close()
            Else
                ' In the body below, lfAgentNS is looked up by FQDN together with the
                ' LogDisplayName text, as a scalar subquery. It relies on at most one row per
                ' pair, and two matching rows would raise an error back to the caller. @Idx is
                ' used only in the final lfAgentNS update.
                rs.Close()
                ' This body matches the lfinserteventlogsns2 created in the main database,
                ' including the final update of lfAgentNS.
                rs.Open("CREATE procedure lfinserteventlogsns2" & vbCrLf _
                & vbTab & "@LogDisplayName varchar(64)," & vbCrLf _
                & vbTab & "@Idx int," & vbCrLf _
                & vbTab & "@FQDN varchar(128)," & vbCrLf _
                & vbTab & "@Source varchar(128)," & vbCrLf _
                & vbTab & "@RecordNumber bigint," & vbCrLf _
                & vbTab & "@SorF tinyint," & vbCrLf _
                & vbTab & "@Category varchar(128)," & vbCrLf _
                & vbTab & "@EventID int," & vbCrLf _
                & vbTab & "@TimeGenerated datetime," & vbCrLf _
                & vbTab & "@TimeCollected datetime," & vbCrLf _
                & vbTab & "@UserName varchar(128)," & vbCrLf _
                & vbTab & "@Computer varchar(128)," & vbCrLf _
                & vbTab & "@Message varchar(8000)," & vbCrLf _
                & vbTab & "@Hash varchar(128)," & vbCrLf _
                & vbTab & "@ReHash varchar(128)" & vbCrLf _
                & "as" & vbCrLf _
                & vbCrLf _
                & "set nocount on" & vbCrLf _
                & "declare @LogDisplayNameId smallint" & vbCrLf _
                & "declare @FQDNId smallint" & vbCrLf _
                & "declare @SourceId smallint" & vbCrLf _
                & "declare @CategoryId smallint" & vbCrLf _
                & "declare @UserNameId int" & vbCrLf _
                & "declare @ComputerId int" & vbCrLf _
                & "declare @MessageId bigint" & vbCrLf _
                & "declare @HashId bigint" & vbCrLf _
                & "declare @ReHashId bigint" & vbCrLf _
                & "declare @Number int" & vbCrLf _
                & "declare @MessageTest varchar(8000)" & vbCrLf _
                & vbCrLf _
                & "select @LogDisplayNameId = (select ID from lfLimited where String = @LogDisplayName)" & vbCrLf _
                & "if (@LogDisplayNameId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@LogDisplayName)" & vbCrLf _
                & vbTab & "select @LogDisplayNameId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @FQDNId = (select ID from lfAgentNS where FQDN = @FQDN and LogDisplayName = @LogDisplayName)" & vbCrLf _
                & vbCrLf _
                & "select @SourceId = (select ID from lfLimited where String = @Source)" & vbCrLf _
                & "if (@SourceId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@Source)" & vbCrLf _
                & vbTab & "select @SourceId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @CategoryId = (select ID from lfLimited where String = @Category)" & vbCrLf _
                & "if (@CategoryId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@Category)" & vbCrLf _
                & vbTab & "select @CategoryId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @UserNameId = (select ID from lfString where String = @UserName)" & vbCrLf _
                & "if (@UserNameId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@UserName)" & vbCrLf _
                & vbTab & "select @UserNameId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ComputerId = (select ID from lfString where String = @Computer)" & vbCrLf _
                & "if (@ComputerId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@Computer)" & vbCrLf _
                & vbTab & "select @ComputerId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ReHashId = (select top 1 ID from lfHash2NS where String = @ReHash order by ID desc)" & vbCrLf _
                & "if (@ReHashId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash2NS (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & "else" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "select @MessageId = (select RefID from lfHash2NS where ID = @ReHashId)" & vbCrLf _
                & vbTab & "select @MessageTest = (select String from lfMessageNS where ID = @MessageId)" & vbCrLf _
                & vbTab & "if (@MessageTest is null or @MessageTest <> @Message)" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                & vbTab & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash2NS (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "select @Number = (select Number from lfHash2NS where ID = @ReHashId)" & vbCrLf _
                & vbTab & vbTab & "if (@Number is null)" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2NS set Number = 2 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2NS set Number = Number + 1 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "insert into lfHash (String) values(@Hash)" & vbCrLf _
                & "select @HashId = @@identity" & vbCrLf _
                & vbCrLf _
                & "insert into lfEventLogsNS (Agent,LogDisplayName,Source,IndexNumber,EntryType,Category,EventID,TimeGenerated,TimeCollected,UserName,Computer,Message,Hash,Rehash) values (@FQDNId,@LogDisplayNameId,@SourceId,@RecordNumber,@SorF,@CategoryId,@EventID,@TimeGenerated,@TimeCollected,@UserNameId,@ComputerId,@MessageId,@HashId,@ReHashId)" & vbCrLf _
                & vbCrLf _
                & "update lfAgentNS set LastInsert = @TimeGenerated, LastContact = @TimeCollected, RecordNumber = @RecordNumber, Idx = @Idx where FQDN = @FQDN and LogDisplayName = @LogDisplayName", cn)
            End If
            'create lfinsertsyslog2 if missing
            rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinsertsyslog2' AND type = 'P'", cn)
            ' Same test as above. Only a missing lfinsertsyslog2 is created.
            If Not rs.BOF And Not rs.EOF Then
                ' Procedure found. Closing here means no open recordset remains on the archive
                ' connection when cn.Close shuts it below.
                rs.Close()
            Else
                ' The body below runs without a transaction, so each statement commits on its own.
                ' An error partway through, such as in the lfSyslog insert, leaves the lfString,
                ' lfMessageNS and lfHashSyslog2 changes made before it in place.
                rs.Close()
                ' Creates lfinsertsyslog2. @TimeGenerated is shifted by @Offset hours before it is
                ' stored, so 14:00 with an Offset of -5 is stored as 09:00, while TimeCollected is
                ' always the server's current UTC time. Host names share lfString with the event
                ' user and computer names, so the same string gets the same ID in both. A message
                ' is reused by @Hash2 alone. When an lfHashSyslog2 row is found, only its Number
                ' is raised and the text is not compared, unlike the event procedures. On the
                ' first copy Number starts at 1, not null. lfHashSyslog2.ID is the lfMessageNS ID
                ' itself, so the two tables share key values. The last insert takes @@identity
                ' right after the lfSyslog insert, so lfHashSyslog.ID follows the new lfSyslog row
                ' only if lfSyslog has an identity column and no trigger changes @@identity. @Hash
                ' and @Hash2 are varchar(64), the same width as the String columns they go into.
                rs.Open("CREATE procedure lfinsertsyslog2" & vbCrLf _
                & vbTab & "@TimeGenerated datetime," & vbCrLf _
                & vbTab & "@Facility tinyint," & vbCrLf _
                & vbTab & "@Priority tinyint," & vbCrLf _
                & vbTab & "@Host varchar(64)," & vbCrLf _
                & vbTab & "@Message varchar(8000)," & vbCrLf _
                & vbTab & "@Offset int," & vbCrLf _
                & vbTab & "@Hash varchar(64)," & vbCrLf _
                & vbTab & "@Hash2 varchar(64)" & vbCrLf _
                & "as" & vbCrLf _
                & vbCrLf _
                & "set nocount on" & vbCrLf _
                & "declare @HostId int" & vbCrLf _
                & "declare @MessageId bigint" & vbCrLf _
                & vbCrLf _
                & "select @TimeGenerated = (select DATEADD(hour,@Offset,@TimeGenerated))" & vbCrLf _
                & vbCrLf _
                & "select @HostId = (select ID from lfString where String = @Host)" & vbCrLf _
                & "if (@HostId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@Host)" & vbCrLf _
                & vbTab & "select @HostId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @MessageId = (select ID from lfHashSyslog2 where String = @Hash2)" & vbCrLf _
                & "if (@MessageId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHashSyslog2 (ID, String, Number) values(@MessageId, @Hash2, 1)" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & "else" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "update lfHashSyslog2 set Number = Number + 1 where ID = @MessageId" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "insert into lfSyslog (TimeGenerated,TimeCollected,Facility,Priority,Host,Message) values (@TimeGenerated,GETUTCDATE(),@Facility,@Priority,@HostId,@MessageId)" & vbCrLf _
                & vbCrLf _
                & "insert into lfHashSyslog (ID, String) values(@@identity, @Hash)", cn)
            End If
            ' The syslog database is opened after the optional SQL block, whether or not that
            ' block runs.
            cn.Close()
            'SQL database variables
            If SQLDBCheck("lfEventsSQL") = 1 Then
                ' This database is opened only when SQLDBCheck returns 1; any other result skips
                ' the whole block. It gets the event hash tables and both event procedures, but no
                ' syslog tables and no lfinsertsyslog2.
                cn.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSQL"))
                ' tbl is changed next, so the index names in this block begin with lfEventsSQL. If
                ' the Open above fails, the Catch runs with cn still closed, and its State test
                ' skips the Close.
                cn.CommandTimeout = 3600
                'lfHash2 variables
                tbl = "lfEventsSQL"
                'add tables
                rs.Open("if OBJECT_ID('lfHash2','U') is null CREATE TABLE lfHash2(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int, RefID bigint)", cn)
                ' Both hash tables are created before the indexes below because each CREATE INDEX
                ' needs its table. Where the tables already exist, OBJECT_ID finds them and these
                ' statements do nothing.
                rs.Open("if OBJECT_ID('lfHash2NS','U') is null CREATE TABLE lfHash2NS(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int, RefID bigint)", cn)
                'add indexes
                rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2_String_ind') CREATE INDEX " & tbl & "_lfHash2_String_ind ON lfHash2 (String)", cn)
                ' In this database the index names carry the prefix lfEventsSQL.
                rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2_Number_ind') CREATE INDEX " & tbl & "_lfHash2_Number_ind ON lfHash2 (Number)", cn)
                ' Named lfEventsSQL_lfHash2NS_String_ind. It serves the @ReHash lookup that
                ' lfinserteventlogsns2 runs in this database.
                rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2NS_String_ind') CREATE INDEX " & tbl & "_lfHash2NS_String_ind ON lfHash2NS (String)", cn)
                ' Named lfEventsSQL_lfHash2NS_Number_ind. Indexes whose names differ only by this
                ' prefix can exist side by side, because each database keeps its own sysindexes
                ' and each check looks only there.
                rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2NS_Number_ind') CREATE INDEX " & tbl & "_lfHash2NS_Number_ind ON lfHash2NS (Number)", cn)
                'create lfinserteventlogs2 if missing
                rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinserteventlogs2' AND type = 'P'", cn)
                ' This check reads lfEventsSQL's own sysobjects, since cn is open on that database
                ' only inside this If.
                If Not rs.BOF And Not rs.EOF Then
                    ' Procedure found; the close frees rs for the lfinserteventlogsns2 check
                    ' below.
                    rs.Close()
                Else
                    ' In this body, each event adds one lfHash row for @Hash. A new or changed
                    ' message adds a second one, the empty row whose identity becomes the lfHash2
                    ' ID. lfHash therefore grows by one or two rows per event, and Hash and ReHash
                    ' values share one ID sequence.
                    rs.Close()
                    ' Same lfinserteventlogs2 body as in the other databases. In this database it
                    ' writes to its own lfEventLogs, lfMessage and lfHash tables.
                    rs.Open("CREATE procedure lfinserteventlogs2" & vbCrLf _
                    & vbTab & "@CorrelationID bigint," & vbCrLf _
                    & vbTab & "@FQDN varchar(128)," & vbCrLf _
                    & vbTab & "@Source varchar(128)," & vbCrLf _
                    & vbTab & "@RecordNumber bigint," & vbCrLf _
                    & vbTab & "@SorF tinyint," & vbCrLf _
                    & vbTab & "@Category tinyint," & vbCrLf _
                    & vbTab & "@EventID smallint," & vbCrLf _
                    & vbTab & "@TimeGenerated datetime," & vbCrLf _
                    & vbTab & "@TimeCollected datetime," & vbCrLf _
                    & vbTab & "@UserName varchar(128)," & vbCrLf _
                    & vbTab & "@Computer varchar(128)," & vbCrLf _
                    & vbTab & "@Message varchar(8000)," & vbCrLf _
                    & vbTab & "@Hash varchar(128)," & vbCrLf _
                    & vbTab & "@ReHash varchar(128)" & vbCrLf _
                    & "as" & vbCrLf _
                    & vbCrLf _
                    & "set nocount on" & vbCrLf _
                    & "declare @FQDNId smallint" & vbCrLf _
                    & "declare @SourceId smallint" & vbCrLf _
                    & "declare @UserNameId int" & vbCrLf _
                    & "declare @ComputerId int" & vbCrLf _
                    & "declare @MessageId bigint" & vbCrLf _
                    & "declare @HashId bigint" & vbCrLf _
                    & "declare @ReHashId bigint" & vbCrLf _
                    & "declare @Number int" & vbCrLf _
                    & "declare @MessageTest varchar(8000)" & vbCrLf _
                    & vbCrLf _
                    & "select @FQDNId = (select ID from lfAgent where FQDN = @FQDN)" & vbCrLf _
                    & vbCrLf _
                    & "select @SourceId = (select ID from lfLimited where String = @Source)" & vbCrLf _
                    & "if (@SourceId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfLimited (String) values(@Source)" & vbCrLf _
                    & vbTab & "select @SourceId = @@identity" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "select @UserNameId = (select ID from lfString where String = @UserName)" & vbCrLf _
                    & "if (@UserNameId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfString (String) values(@UserName)" & vbCrLf _
                    & vbTab & "select @UserNameId = @@identity" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "select @ComputerId = (select ID from lfString where String = @Computer)" & vbCrLf _
                    & "if (@ComputerId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfString (String) values(@Computer)" & vbCrLf _
                    & vbTab & "select @ComputerId = @@identity" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "select @ReHashId = (select top 1 ID from lfHash2 where String = @ReHash order by ID desc)" & vbCrLf _
                    & "if (@ReHashId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfMessage (String) values(@Message)" & vbCrLf _
                    & vbTab & "select @MessageId = @@identity" & vbCrLf _
                    & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                    & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                    & vbTab & "insert into lfHash2 (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & "else" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "select @MessageId = (select RefID from lfHash2 where ID = @ReHashId)" & vbCrLf _
                    & vbTab & "select @MessageTest = (select String from lfMessage where ID = @MessageId)" & vbCrLf _
                    & vbTab & "if (@MessageTest is null or @MessageTest <> @Message)" & vbCrLf _
                    & vbTab & vbTab & "begin" & vbCrLf _
                    & vbTab & vbTab & "insert into lfMessage (String) values(@Message)" & vbCrLf _
                    & vbTab & vbTab & "select @MessageId = @@identity" & vbCrLf _
                    & vbTab & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                    & vbTab & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                    & vbTab & vbTab & "insert into lfHash2 (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                    & vbTab & vbTab & "end" & vbCrLf _
                    & vbTab & "else" & vbCrLf _
                    & vbTab & vbTab & "begin" & vbCrLf _
                    & vbTab & vbTab & "select @Number = (select Number from lfHash2 where ID = @ReHashId)" & vbCrLf _
                    & vbTab & vbTab & "if (@Number is null)" & vbCrLf _
                    & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                    & vbTab & vbTab & vbTab & "update lfHash2 set Number = 2 where ID = @ReHashId" & vbCrLf _
                    & vbTab & vbTab & vbTab & "end" & vbCrLf _
                    & vbTab & vbTab & "else" & vbCrLf _
                    & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                    & vbTab & vbTab & vbTab & "update lfHash2 set Number = Number + 1 where ID = @ReHashId" & vbCrLf _
                    & vbTab & vbTab & vbTab & "end" & vbCrLf _
                    & vbTab & vbTab & "end" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "insert into lfHash (String) values(@Hash)" & vbCrLf _
                    & "select @HashId = @@identity" & vbCrLf _
                    & vbCrLf _
                    & "insert into lfEventLogs (Agent,Source,IndexNumber,EntryType,Category,EventID,TimeGenerated,TimeCollected,UserName,Computer,Message,Hash,Rehash,CorrelationID) values (@FQDNId,@SourceId,@RecordNumber,@SorF,@Category,@EventID,@TimeGenerated,@TimeCollected,@UserNameId,@ComputerId,@MessageId,@HashId,@ReHashId,@CorrelationID)", cn)
                End If
                'create lfinserteventlogsns2 if missing
                rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinserteventlogsns2' AND type = 'P'", cn)
                ' Whichever branch the lfinserteventlogs2 step took, it left rs closed, so this
                ' Open can reuse rs without a Close first.
                If Not rs.BOF And Not rs.EOF Then
                    ' Procedure found. The close matters because cn.Close follows inside this If,
                    ' and rs is reused for the syslog database.
                    rs.Close()
                Else
                    ' In the body below, the repeat count works as in lfinserteventlogs2 but on
                    ' lfHash2NS. Number stays null after the first store, becomes 2 on the first
                    ' repeat and then rises by one. Four identical messages under one ReHash
                    ' therefore leave Number at 4.
                    rs.Close()
                    ' Same lfinserteventlogsns2 body as in the other databases. In this database
                    ' the agent lookup and the final update use its own lfAgentNS.
                    rs.Open("CREATE procedure lfinserteventlogsns2" & vbCrLf _
                    & vbTab & "@LogDisplayName varchar(64)," & vbCrLf _
                    & vbTab & "@Idx int," & vbCrLf _
                    & vbTab & "@FQDN varchar(128)," & vbCrLf _
                    & vbTab & "@Source varchar(128)," & vbCrLf _
                    & vbTab & "@RecordNumber bigint," & vbCrLf _
                    & vbTab & "@SorF tinyint," & vbCrLf _
                    & vbTab & "@Category varchar(128)," & vbCrLf _
                    & vbTab & "@EventID int," & vbCrLf _
                    & vbTab & "@TimeGenerated datetime," & vbCrLf _
                    & vbTab & "@TimeCollected datetime," & vbCrLf _
                    & vbTab & "@UserName varchar(128)," & vbCrLf _
                    & vbTab & "@Computer varchar(128)," & vbCrLf _
                    & vbTab & "@Message varchar(8000)," & vbCrLf _
                    & vbTab & "@Hash varchar(128)," & vbCrLf _
                    & vbTab & "@ReHash varchar(128)" & vbCrLf _
                    & "as" & vbCrLf _
                    & vbCrLf _
                    & "set nocount on" & vbCrLf _
                    & "declare @LogDisplayNameId smallint" & vbCrLf _
                    & "declare @FQDNId smallint" & vbCrLf _
                    & "declare @SourceId smallint" & vbCrLf _
                    & "declare @CategoryId smallint" & vbCrLf _
                    & "declare @UserNameId int" & vbCrLf _
                    & "declare @ComputerId int" & vbCrLf _
                    & "declare @MessageId bigint" & vbCrLf _
                    & "declare @HashId bigint" & vbCrLf _
                    & "declare @ReHashId bigint" & vbCrLf _
                    & "declare @Number int" & vbCrLf _
                    & "declare @MessageTest varchar(8000)" & vbCrLf _
                    & vbCrLf _
                    & "select @LogDisplayNameId = (select ID from lfLimited where String = @LogDisplayName)" & vbCrLf _
                    & "if (@LogDisplayNameId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfLimited (String) values(@LogDisplayName)" & vbCrLf _
                    & vbTab & "select @LogDisplayNameId = @@identity" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "select @FQDNId = (select ID from lfAgentNS where FQDN = @FQDN and LogDisplayName = @LogDisplayName)" & vbCrLf _
                    & vbCrLf _
                    & "select @SourceId = (select ID from lfLimited where String = @Source)" & vbCrLf _
                    & "if (@SourceId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfLimited (String) values(@Source)" & vbCrLf _
                    & vbTab & "select @SourceId = @@identity" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "select @CategoryId = (select ID from lfLimited where String = @Category)" & vbCrLf _
                    & "if (@CategoryId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfLimited (String) values(@Category)" & vbCrLf _
                    & vbTab & "select @CategoryId = @@identity" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "select @UserNameId = (select ID from lfString where String = @UserName)" & vbCrLf _
                    & "if (@UserNameId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfString (String) values(@UserName)" & vbCrLf _
                    & vbTab & "select @UserNameId = @@identity" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "select @ComputerId = (select ID from lfString where String = @Computer)" & vbCrLf _
                    & "if (@ComputerId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfString (String) values(@Computer)" & vbCrLf _
                    & vbTab & "select @ComputerId = @@identity" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "select @ReHashId = (select top 1 ID from lfHash2NS where String = @ReHash order by ID desc)" & vbCrLf _
                    & "if (@ReHashId is null)" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                    & vbTab & "select @MessageId = @@identity" & vbCrLf _
                    & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                    & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                    & vbTab & "insert into lfHash2NS (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & "else" & vbCrLf _
                    & vbTab & "begin" & vbCrLf _
                    & vbTab & "select @MessageId = (select RefID from lfHash2NS where ID = @ReHashId)" & vbCrLf _
                    & vbTab & "select @MessageTest = (select String from lfMessageNS where ID = @MessageId)" & vbCrLf _
                    & vbTab & "if (@MessageTest is null or @MessageTest <> @Message)" & vbCrLf _
                    & vbTab & vbTab & "begin" & vbCrLf _
                    & vbTab & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                    & vbTab & vbTab & "select @MessageId = @@identity" & vbCrLf _
                    & vbTab & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                    & vbTab & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                    & vbTab & vbTab & "insert into lfHash2NS (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                    & vbTab & vbTab & "end" & vbCrLf _
                    & vbTab & "else" & vbCrLf _
                    & vbTab & vbTab & "begin" & vbCrLf _
                    & vbTab & vbTab & "select @Number = (select Number from lfHash2NS where ID = @ReHashId)" & vbCrLf _
                    & vbTab & vbTab & "if (@Number is null)" & vbCrLf _
                    & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                    & vbTab & vbTab & vbTab & "update lfHash2NS set Number = 2 where ID = @ReHashId" & vbCrLf _
                    & vbTab & vbTab & vbTab & "end" & vbCrLf _
                    & vbTab & vbTab & "else" & vbCrLf _
                    & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                    & vbTab & vbTab & vbTab & "update lfHash2NS set Number = Number + 1 where ID = @ReHashId" & vbCrLf _
                    & vbTab & vbTab & vbTab & "end" & vbCrLf _
                    & vbTab & vbTab & "end" & vbCrLf _
                    & vbTab & "end" & vbCrLf _
                    & vbCrLf _
                    & "insert into lfHash (String) values(@Hash)" & vbCrLf _
                    & "select @HashId = @@identity" & vbCrLf _
                    & vbCrLf _
                    & "insert into lfEventLogsNS (Agent,LogDisplayName,Source,IndexNumber,EntryType,Category,EventID,TimeGenerated,TimeCollected,UserName,Computer,Message,Hash,Rehash) values (@FQDNId,@LogDisplayNameId,@SourceId,@RecordNumber,@SorF,@CategoryId,@EventID,@TimeGenerated,@TimeCollected,@UserNameId,@ComputerId,@MessageId,@HashId,@ReHashId)" & vbCrLf _
                    & vbCrLf _
                    & "update lfAgentNS set LastInsert = @TimeGenerated, LastContact = @TimeCollected, RecordNumber = @RecordNumber, Idx = @Idx where FQDN = @FQDN and LogDisplayName = @LogDisplayName", cn)
                End If
                ' The close sits inside the If because the connection was opened only when the SQL
                ' database is processed.
                cn.Close()
            End If
            'Syslog database variables
            cn.Open(Replace(DSN, "DATABASE=lfEvents", "DATABASE=lfEventsSyslog"))
            ' The syslog database gets the same set as the archive: both event hash tables, both
            ' syslog hash tables, their indexes and all three procedures.
            cn.CommandTimeout = 3600
            'lfHash2 variables
            tbl = "lfEventsSyslog"
            'add tables
            rs.Open("if OBJECT_ID('lfHash2','U') is null CREATE TABLE lfHash2(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int, RefID bigint)", cn)
            ' lfinserteventlogsns2, created further down, reads and writes lfHash2NS. SQL Server
            ' resolves table names inside a procedure when it runs rather than at CREATE, so this
            ' table must exist before the procedure is first called, not before it is created.
            rs.Open("if OBJECT_ID('lfHash2NS','U') is null CREATE TABLE lfHash2NS(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int, RefID bigint)", cn)
            ' ID is bigint with no identity, so it only ever holds values passed in by
            ' lfinsertsyslog2. Its primary key rejects a second row that carries the same ID.
            rs.Open("if OBJECT_ID('lfHashSyslog','U') is null CREATE TABLE lfHashSyslog(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL)", cn)
            ' lfHashSyslog2 IDs are lfMessageNS IDs taken in the same database. That table and
            ' lfMessageNS must therefore sit together for the copied ID to name the right message.
            rs.Open("if OBJECT_ID('lfHashSyslog2','U') is null CREATE TABLE lfHashSyslog2(ID bigint NOT NULL PRIMARY KEY,String varchar(64) NOT NULL, Number int)", cn)
            'add indexes
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2_String_ind') CREATE INDEX " & tbl & "_lfHash2_String_ind ON lfHash2 (String)", cn)
            ' In this database the index names carry the prefix lfEventsSyslog.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2_Number_ind') CREATE INDEX " & tbl & "_lfHash2_Number_ind ON lfHash2 (Number)", cn)
            ' As in the other databases, the lfHash2NS indexes are created after the tables exist.
            ' Here they carry the lfEventsSyslog prefix, for example
            ' lfEventsSyslog_lfHash2NS_String_ind.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2NS_String_ind') CREATE INDEX " & tbl & "_lfHash2NS_String_ind ON lfHash2NS (String)", cn)
            ' Named lfEventsSyslog_lfHash2NS_Number_ind. It orders rows by the repeat count that
            ' the NS procedure keeps in this database.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHash2NS_Number_ind') CREATE INDEX " & tbl & "_lfHash2NS_Number_ind ON lfHash2NS (Number)", cn)
            ' This index is not declared UNIQUE, so the CREATE succeeds even on a table that
            ' already holds repeated Hash2 values.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHashSyslog2_String_ind') CREATE INDEX " & tbl & "_lfHashSyslog2_String_ind ON lfHashSyslog2 (String)", cn)
            ' This is the last index step before the procedure checks. On a rerun, all six index
            ' checks in this database find their names and do nothing.
            rs.Open("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = '" & tbl & "_lfHashSyslog2_Number_ind') CREATE INDEX " & tbl & "_lfHashSyslog2_Number_ind ON lfHashSyslog2 (Number)", cn)
            'create lfinserteventlogs2 if missing
            rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinserteventlogs2' AND type = 'P'", cn)
            ' This check reads lfEventsSyslog's sysobjects. Each database is tested on its own, so
            ' this event procedure is installed here even though the main database already has
            ' one.
            If Not rs.BOF And Not rs.EOF Then
                ' Every procedure check in this method ends with rs closed on both branches, so
                ' the next rs.Open never meets an open recordset.
                rs.Close()
            Else
                ' In the body below, @FQDNId and @SourceId are smallint, while the user and
                ' computer IDs are int. lfAgent and lfLimited IDs used here must therefore stay
                ' within 32767, while lfString IDs can reach 2147483647.
                rs.Close()
                ' Same lfinserteventlogs2 body as in the other databases.
                rs.Open("CREATE procedure lfinserteventlogs2" & vbCrLf _
                & vbTab & "@CorrelationID bigint," & vbCrLf _
                & vbTab & "@FQDN varchar(128)," & vbCrLf _
                & vbTab & "@Source varchar(128)," & vbCrLf _
                & vbTab & "@RecordNumber bigint," & vbCrLf _
                & vbTab & "@SorF tinyint," & vbCrLf _
                & vbTab & "@Category tinyint," & vbCrLf _
                & vbTab & "@EventID smallint," & vbCrLf _
                & vbTab & "@TimeGenerated datetime," & vbCrLf _
                & vbTab & "@TimeCollected datetime," & vbCrLf _
                & vbTab & "@UserName varchar(128)," & vbCrLf _
                & vbTab & "@Computer varchar(128)," & vbCrLf _
                & vbTab & "@Message varchar(8000)," & vbCrLf _
                & vbTab & "@Hash varchar(128)," & vbCrLf _
                & vbTab & "@ReHash varchar(128)" & vbCrLf _
                & "as" & vbCrLf _
                & vbCrLf _
                & "set nocount on" & vbCrLf _
                & "declare @FQDNId smallint" & vbCrLf _
                & "declare @SourceId smallint" & vbCrLf _
                & "declare @UserNameId int" & vbCrLf _
                & "declare @ComputerId int" & vbCrLf _
                & "declare @MessageId bigint" & vbCrLf _
                & "declare @HashId bigint" & vbCrLf _
                & "declare @ReHashId bigint" & vbCrLf _
                & "declare @Number int" & vbCrLf _
                & "declare @MessageTest varchar(8000)" & vbCrLf _
                & vbCrLf _
                & "select @FQDNId = (select ID from lfAgent where FQDN = @FQDN)" & vbCrLf _
                & vbCrLf _
                & "select @SourceId = (select ID from lfLimited where String = @Source)" & vbCrLf _
                & "if (@SourceId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@Source)" & vbCrLf _
                & vbTab & "select @SourceId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @UserNameId = (select ID from lfString where String = @UserName)" & vbCrLf _
                & "if (@UserNameId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@UserName)" & vbCrLf _
                & vbTab & "select @UserNameId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ComputerId = (select ID from lfString where String = @Computer)" & vbCrLf _
                & "if (@ComputerId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@Computer)" & vbCrLf _
                & vbTab & "select @ComputerId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ReHashId = (select top 1 ID from lfHash2 where String = @ReHash order by ID desc)" & vbCrLf _
                & "if (@ReHashId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfMessage (String) values(@Message)" & vbCrLf _
                & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash2 (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & "else" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "select @MessageId = (select RefID from lfHash2 where ID = @ReHashId)" & vbCrLf _
                & vbTab & "select @MessageTest = (select String from lfMessage where ID = @MessageId)" & vbCrLf _
                & vbTab & "if (@MessageTest is null or @MessageTest <> @Message)" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "insert into lfMessage (String) values(@Message)" & vbCrLf _
                & vbTab & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash2 (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "select @Number = (select Number from lfHash2 where ID = @ReHashId)" & vbCrLf _
                & vbTab & vbTab & "if (@Number is null)" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2 set Number = 2 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2 set Number = Number + 1 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "insert into lfHash (String) values(@Hash)" & vbCrLf _
                & "select @HashId = @@identity" & vbCrLf _
                & vbCrLf _
                & "insert into lfEventLogs (Agent,Source,IndexNumber,EntryType,Category,EventID,TimeGenerated,TimeCollected,UserName,Computer,Message,Hash,Rehash,CorrelationID) values (@FQDNId,@SourceId,@RecordNumber,@SorF,@Category,@EventID,@TimeGenerated,@TimeCollected,@UserNameId,@ComputerId,@MessageId,@HashId,@ReHashId,@CorrelationID)", cn)
            End If
            'create lfinserteventlogsns2 if missing
            rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinserteventlogsns2' AND type = 'P'", cn)
            ' The lfinserteventlogs2 step above left rs closed on either branch, so this check
            ' opens it directly.
            If Not rs.BOF And Not rs.EOF Then
                ' Procedure found. After the close, rs is free for the lfinsertsyslog2 check, the
                ' last one in the method.
                rs.Close()
            Else
                ' The body below writes @TimeGenerated and @TimeCollected into the new
                ' lfEventLogsNS row and also into lfAgentNS as LastInsert and LastContact. The
                ' last call wins, so an older event sent after a newer one moves LastInsert back.
                rs.Close()
                ' Same lfinserteventlogsns2 body as in the other databases.
                rs.Open("CREATE procedure lfinserteventlogsns2" & vbCrLf _
                & vbTab & "@LogDisplayName varchar(64)," & vbCrLf _
                & vbTab & "@Idx int," & vbCrLf _
                & vbTab & "@FQDN varchar(128)," & vbCrLf _
                & vbTab & "@Source varchar(128)," & vbCrLf _
                & vbTab & "@RecordNumber bigint," & vbCrLf _
                & vbTab & "@SorF tinyint," & vbCrLf _
                & vbTab & "@Category varchar(128)," & vbCrLf _
                & vbTab & "@EventID int," & vbCrLf _
                & vbTab & "@TimeGenerated datetime," & vbCrLf _
                & vbTab & "@TimeCollected datetime," & vbCrLf _
                & vbTab & "@UserName varchar(128)," & vbCrLf _
                & vbTab & "@Computer varchar(128)," & vbCrLf _
                & vbTab & "@Message varchar(8000)," & vbCrLf _
                & vbTab & "@Hash varchar(128)," & vbCrLf _
                & vbTab & "@ReHash varchar(128)" & vbCrLf _
                & "as" & vbCrLf _
                & vbCrLf _
                & "set nocount on" & vbCrLf _
                & "declare @LogDisplayNameId smallint" & vbCrLf _
                & "declare @FQDNId smallint" & vbCrLf _
                & "declare @SourceId smallint" & vbCrLf _
                & "declare @CategoryId smallint" & vbCrLf _
                & "declare @UserNameId int" & vbCrLf _
                & "declare @ComputerId int" & vbCrLf _
                & "declare @MessageId bigint" & vbCrLf _
                & "declare @HashId bigint" & vbCrLf _
                & "declare @ReHashId bigint" & vbCrLf _
                & "declare @Number int" & vbCrLf _
                & "declare @MessageTest varchar(8000)" & vbCrLf _
                & vbCrLf _
                & "select @LogDisplayNameId = (select ID from lfLimited where String = @LogDisplayName)" & vbCrLf _
                & "if (@LogDisplayNameId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@LogDisplayName)" & vbCrLf _
                & vbTab & "select @LogDisplayNameId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @FQDNId = (select ID from lfAgentNS where FQDN = @FQDN and LogDisplayName = @LogDisplayName)" & vbCrLf _
                & vbCrLf _
                & "select @SourceId = (select ID from lfLimited where String = @Source)" & vbCrLf _
                & "if (@SourceId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@Source)" & vbCrLf _
                & vbTab & "select @SourceId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @CategoryId = (select ID from lfLimited where String = @Category)" & vbCrLf _
                & "if (@CategoryId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfLimited (String) values(@Category)" & vbCrLf _
                & vbTab & "select @CategoryId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @UserNameId = (select ID from lfString where String = @UserName)" & vbCrLf _
                & "if (@UserNameId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@UserName)" & vbCrLf _
                & vbTab & "select @UserNameId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ComputerId = (select ID from lfString where String = @Computer)" & vbCrLf _
                & "if (@ComputerId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@Computer)" & vbCrLf _
                & vbTab & "select @ComputerId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @ReHashId = (select top 1 ID from lfHash2NS where String = @ReHash order by ID desc)" & vbCrLf _
                & "if (@ReHashId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHash2NS (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & "else" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "select @MessageId = (select RefID from lfHash2NS where ID = @ReHashId)" & vbCrLf _
                & vbTab & "select @MessageTest = (select String from lfMessageNS where ID = @MessageId)" & vbCrLf _
                & vbTab & "if (@MessageTest is null or @MessageTest <> @Message)" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                & vbTab & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash (String) values('')" & vbCrLf _
                & vbTab & vbTab & "select @ReHashId = @@identity" & vbCrLf _
                & vbTab & vbTab & "insert into lfHash2NS (ID, String, RefID) values(@ReHashId, @ReHash, @MessageId)" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & "select @Number = (select Number from lfHash2NS where ID = @ReHashId)" & vbCrLf _
                & vbTab & vbTab & "if (@Number is null)" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2NS set Number = 2 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "else" & vbCrLf _
                & vbTab & vbTab & vbTab & "begin" & vbCrLf _
                & vbTab & vbTab & vbTab & "update lfHash2NS set Number = Number + 1 where ID = @ReHashId" & vbCrLf _
                & vbTab & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & vbTab & "end" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "insert into lfHash (String) values(@Hash)" & vbCrLf _
                & "select @HashId = @@identity" & vbCrLf _
                & vbCrLf _
                & "insert into lfEventLogsNS (Agent,LogDisplayName,Source,IndexNumber,EntryType,Category,EventID,TimeGenerated,TimeCollected,UserName,Computer,Message,Hash,Rehash) values (@FQDNId,@LogDisplayNameId,@SourceId,@RecordNumber,@SorF,@CategoryId,@EventID,@TimeGenerated,@TimeCollected,@UserNameId,@ComputerId,@MessageId,@HashId,@ReHashId)" & vbCrLf _
                & vbCrLf _
                & "update lfAgentNS set LastInsert = @TimeGenerated, LastContact = @TimeCollected, RecordNumber = @RecordNumber, Idx = @Idx where FQDN = @FQDN and LogDisplayName = @LogDisplayName", cn)
            End If
            'create lfinsertsyslog2 if missing
            rs.Open("SELECT name FROM sysobjects WHERE name = 'lfinsertsyslog2' AND type = 'P'", cn)
            ' Final procedure check, run against the syslog database's own sysobjects.
            If Not rs.BOF And Not rs.EOF Then
                ' Procedure found. Closing here leaves rs closed before the cn.Close that ends the
                ' success path.
                rs.Close()
            Else
                ' lfSyslog.Message receives the lfMessageNS ID, which is the a.[Message] = b.[ID]
                ' join GeneratePrivUserStats14 uses when it counts syslog rows in lfEventsSyslog.
                ' That method filters TimeGenerated against GETUTCDATE(). Since TimeGenerated here
                ' is the sender's time moved by @Offset hours, the Offset decides which rows fall
                ' inside its 1-day and 7-day windows.
                rs.Close()
                ' This body matches the lfinsertsyslog2 created in the archive. A change to one
                ' copy reaches only that database.
                rs.Open("CREATE procedure lfinsertsyslog2" & vbCrLf _
                & vbTab & "@TimeGenerated datetime," & vbCrLf _
                & vbTab & "@Facility tinyint," & vbCrLf _
                & vbTab & "@Priority tinyint," & vbCrLf _
                & vbTab & "@Host varchar(64)," & vbCrLf _
                & vbTab & "@Message varchar(8000)," & vbCrLf _
                & vbTab & "@Offset int," & vbCrLf _
                & vbTab & "@Hash varchar(64)," & vbCrLf _
                & vbTab & "@Hash2 varchar(64)" & vbCrLf _
                & "as" & vbCrLf _
                & vbCrLf _
                & "set nocount on" & vbCrLf _
                & "declare @HostId int" & vbCrLf _
                & "declare @MessageId bigint" & vbCrLf _
                & vbCrLf _
                & "select @TimeGenerated = (select DATEADD(hour,@Offset,@TimeGenerated))" & vbCrLf _
                & vbCrLf _
                & "select @HostId = (select ID from lfString where String = @Host)" & vbCrLf _
                & "if (@HostId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfString (String) values(@Host)" & vbCrLf _
                & vbTab & "select @HostId = @@identity" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "select @MessageId = (select ID from lfHashSyslog2 where String = @Hash2)" & vbCrLf _
                & "if (@MessageId is null)" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "insert into lfMessageNS (String) values(@Message)" & vbCrLf _
                & vbTab & "select @MessageId = @@identity" & vbCrLf _
                & vbTab & "insert into lfHashSyslog2 (ID, String, Number) values(@MessageId, @Hash2, 1)" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & "else" & vbCrLf _
                & vbTab & "begin" & vbCrLf _
                & vbTab & "update lfHashSyslog2 set Number = Number + 1 where ID = @MessageId" & vbCrLf _
                & vbTab & "end" & vbCrLf _
                & vbCrLf _
                & "insert into lfSyslog (TimeGenerated,TimeCollected,Facility,Priority,Host,Message) values (@TimeGenerated,GETUTCDATE(),@Facility,@Priority,@HostId,@MessageId)" & vbCrLf _
                & vbCrLf _
                & "insert into lfHashSyslog (ID, String) values(@@identity, @Hash)", cn)
            End If
            ' This is reached only when every step succeeded; on an exception control goes
            ' straight to the Catch.
            cn.Close()
            ' Releases the references to the ADO objects.
            rs = Nothing : cn = Nothing
        Catch ex As Exception
            ' This log entry is the only trace of a failure. The function returns the same way on
            ' success and on failure, so a caller cannot tell them apart.
            WriteAppLog("Updating LogClarity 4.5 variables failed. Please make sure lfsa account on sql server has been granted the db_owner role on all lfEvent databases. Message: " & ex.Message)
            ' If the failure came while rs was open, rs is still open here. An example is reading
            ' Fields(0) of the empty result when lfFilter has no clustered index. State is 0 only
            ' when rs is closed, so a closed rs is not closed a second time.
            If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
            ' cn is open on whichever database was being upgraded when the error came. It is
            ' closed instead if cn.Open itself failed, for example on a database that does not
            ' exist, and the State test covers both cases.
            If cn IsNot Nothing AndAlso cn.State <> 0 Then cn.Close()
            ' Both references are cleared on this path just as on the success path, so nothing
            ' carries over between calls. The next call creates fresh ADO objects at the top of
            ' the Try.
            rs = Nothing : cn = Nothing
        End Try
    End Function
End Class
