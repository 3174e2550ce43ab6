' Builds fresh VistaDB database files from nothing. Each of the three shared Create functions
' deletes any file already at the given path, then issues CREATE DATABASE and a fixed sequence of
' CREATE TABLE statements through one command object. It finally seeds tbl_last_update with one
' timestamped row per table recorded in a local list. A currentTable string tracks the step in
' progress so the single catch block can say what failed, and the outcome reaches the caller as a
' DBResult rather than as an exception. The site and call-home builders share the same fifteen
' tables, the call-home one adds two more, and the admin builder has its own set.
Imports System.IO

Imports VistaDB.Provider

''' <summary>
''' Class used to create databases for both Admin and Site. 
''' </summary>
Public Class DatabaseManager

    ''' <summary>
    ''' Outcome of a Create call. Although Success starts False here, every Create function sets it
    ''' True first and only its catch blocks set it back to False, so ErrorMsg carries text only
    ''' when a step has failed.
    ''' </summary>
    Public Class DBResult
        Public Success As Boolean = False
        Public ErrorMsg As String = ""
    End Class

    ''' <summary>
    ''' Create a new database file.
    ''' </summary>
    Public Shared Function CreateSiteDB(ByVal DBFileName As String) As DBResult
        ' Start from success; only the two catch blocks below turn this into a failure, so a
        ' caller tests Success and reads ErrorMsg only when it is False.
        Dim result As DBResult = New DBResult
        result.Success = True
        result.ErrorMsg = ""
        ' Names the step in progress, which the catch block reads to build its message. Empty
        ' means CREATE DATABASE itself, a table name means that table's CREATE TABLE, and
        ' "prefill" means the seeding loop at the end.
        Dim currentTable As String = ""

        ' Collects every table that should receive a row in tbl_last_update. A table created
        ' without being added here is still built but gets no row.
        Dim tableList As List(Of String) = New List(Of String)

        ' Any existing file at the path is removed first, so its contents are lost and CREATE
        ' DATABASE never meets an existing file. If File.Delete throws, for example an IOException
        ' because the file is in use or an UnauthorizedAccessException, the method returns at once
        ' with that message and opens no connection.
        Try
            If (System.IO.File.Exists(DBFileName)) Then
                System.IO.File.Delete(DBFileName)
            End If
        Catch ex As Exception
            result.Success = False
            result.ErrorMsg = ex.Message
            Return result
        End Try

        ' The connection gets no connection string. Every later statement reuses this cn and cmd,
        ' so each CREATE TABLE runs on whatever database the CREATE DATABASE statement leaves open
        ' on this connection.
        Using cn As New VistaDBConnection()
            Using cmd As New VistaDBCommand("", cn)
                ' One Try covers every statement, so the first failure ends the whole sequence.
                ' Tables created before it stay in the new file, and the catch only reports the
                ' failure; the next call removes that file in the delete step above.
                Try
                    currentTable = ""
                    ' Single quotes in the path are doubled so the path stays inside the SQL
                    ' string literal. For example, C:\Data\site's.vdb3 becomes
                    ' 'C:\Data\site''s.vdb3'. currentTable was just cleared, so a failure here is
                    ' reported with the file name.
                    cmd.CommandText = "CREATE DATABASE '" & Replace(DBFileName, "'", "''") & "';"
                    cmd.ExecuteNonQuery()

                    ' Every table step follows this pattern. It sets currentTable first so a
                    ' failure is blamed on this table, records the name for the seeding loop, and
                    ' then runs the DDL.
                    currentTable = "tbl_player_info"
                    tableList.Add(currentTable)
                    ' player_id is the primary key, so there is one row per player. port defaults
                    ' to 0 when an insert leaves it out.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_player_info ( " & _
                        "player_id varchar(32) NOT NULL, " & _
                        "player_name varchar(64), " & _
                        "description varchar(1024), " & _
                        "street varchar(128), " & _
                        "city varchar(128), " & _
                        "state varchar(64), " & _
                        "postal_code varchar(32), " & _
                        "country varchar(64), " & _
                        "timezone varchar(32), " & _
                        "player_ip varchar(15), " & _
                        "port int default 0, " & _
                        "custom_field_1 varchar(128), " & _
                        "custom_field_2 varchar(128), " & _
                        "media_playlist text, " & _
                        "browser_playlist text, " & _
                        "existing_list text, " & _
                        "download_schedule text, " & _
                        "content_name varchar(64), " & _
                        "player_group varchar(64), " & _
                        "am_options text, " & _
                        "player_type varchar(32), " & _
                        "player_config text, " & _
                        "priority_content_name varchar(64), " & _
                        "PRIMARY KEY ( player_id )) "
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_player_state"
                    tableList.Add(currentTable)
                    ' Keyed by player_id like tbl_player_info, so a player id can have at most one
                    ' state row.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_player_state ( " & _
                        "player_id varchar(32) NOT NULL, " & _
                        "existing_files text, " & _
                        "media_playlist text, " & _
                        "browser_playlist text, " & _
                        "resolution varchar(32), " & _
                        "sync char(1), " & _
                        "PRIMARY KEY ( player_id )) "
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_group_info"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_group_info ( " & _
                        "group_name varchar(64) NOT NULL, " & _
                        "description varchar(1024), " & _
                        "PRIMARY KEY (group_name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_groups"
                    tableList.Add(currentTable)
                    ' The composite key (group_name, player_id) lets a player belong to several
                    ' groups and a group hold several players, but the same pair can appear only
                    ' once.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_groups ( " & _
                        "group_name varchar(64) NOT NULL, " & _
                        "player_id varchar(32), " & _
                        "PRIMARY KEY (group_name,player_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_content_info"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_content_info (" & _
                        "content_name varchar(64) NOT NULL," & _
                        "description varchar(1024)," & _
                        "timestamp DateTime," & _
                        "content_size bigint," & _
                        "content_hr_size varchar(16)," & _
                        "file_count int," & _
                        "default_pl varchar(64)," & _
                        "PRIMARY KEY(content_name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_playlist_info"
                    tableList.Add(currentTable)
                    ' The key is (playlist_name, content_name), so the same playlist name may
                    ' repeat under different content names but not twice under one.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_playlist_info ( " & _
                        "content_name varchar(64) NOT NULL, " & _
                        "playlist_name varchar(64) NOT NULL, " & _
                        "description varchar(1024), " & _
                        "media_playlist text, " & _
                        "browser_playlist text, " & _
                        "PRIMARY KEY(playlist_name,content_name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_schedule_info"
                    tableList.Add(currentTable)
                    ' schedule_id is an IDENTITY(1,1) column, so the first row gets 1 and each
                    ' later row the next integer; inserts leave it out.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_schedule_info ( " & _
                        "schedule_id int NOT NULL IDENTITY(1,1), " & _
                        "content_name varchar(64), " & _
                        "playlist_name varchar(64), " & _
                        "schedule_data text, " & _
                        "isDefault char(1), " & _
                        "start_date DateTime, " & _
                        "PRIMARY KEY (schedule_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_last_update"
                    tableList.Add(currentTable)
                    ' Created before the seeding loop writes into it, and added to tableList
                    ' above, so it gets a row for itself. table_name is the key, so a name that
                    ' appeared twice in tableList would make its second insert fail and be
                    ' reported as the prefill error.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_last_update ( " & _
                        "table_name varchar(32), " & _
                        "timestamp DateTime, " & _
                        "PRIMARY KEY (table_name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_site_user"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_site_user ( " & _
                        "name varchar(32) NOT NULL , " & _
                        "password varchar(32), " & _
                        "description varchar(1024), " & _
                        "privilege char(1), " & _
                        "logged_in char(1)," & _
                        "PRIMARY KEY (name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_site_notifications"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_site_notifications ( " & _
                        "email varchar(128), " & _
                        "enable char(1), " & _
                        "notify_options text," & _
                        "PRIMARY KEY (email))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_media"
                    tableList.Add(currentTable)
                    ' media_id is generated by IDENTITY(1,1), so each media row gets its own
                    ' increasing number without the caller supplying one.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_media ( " & _
                        "media_id int NOT NULL IDENTITY(1,1), " & _
                        "file_name varchar(128), " & _
                        "file_path varchar(128), " & _
                        "use_system_server char(1), " & _
                        "media_server varchar(128), " & _
                        "media_type varchar(16), " & _
                        "media_size int, " & _
                        "description varchar(1024), " & _
                        "preview_path varchar(128), " & _
                        "preview_enable char(1), " & _
                        "media_hr_size varchar(16), " & _
                        "media_account varchar(128), " & _
                        "PRIMARY KEY (media_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_template"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_template ( " & _
                        "template_name varchar(64), " & _
                        "description varchar(1024), " & _
                        "template_data text, " & _
                        "PRIMARY KEY (template_name))"
                    cmd.ExecuteNonQuery()

                    ' log not part of update
                    currentTable = "tbl_player_log"
                    ' tableList.Add is skipped here and for tbl_download_log, so neither log table
                    ' gets a tbl_last_update row. currentTable is still set, so a failure of
                    ' either CREATE still names the table.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_player_log ( " & _
                        "log_id int NOT NULL IDENTITY(1,1), " & _
                        "player_id varchar(12), " & _
                        "log_type int, " & _
                        "timestamp DateTime, " & _
                        "message varchar(256), " & _
                        "rec_timestamp DateTime, " & _
                        "PRIMARY KEY (log_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_download_log"
                    cmd.CommandText = _
                        "CREATE TABLE tbl_download_log ( " & _
                        "log_id int NOT NULL IDENTITY(1,1), " & _
                        "player_id varchar(32) NOT NULL, " & _
                        "file_name varchar(128), " & _
                        "file_size int, " & _
                        "timestamp DateTime, " & _
                        "PRIMARY KEY (log_id))"
                    cmd.ExecuteNonQuery()

                    'tbl_accounts
                    currentTable = "tbl_accounts"
                    ' Listed again after the two unlisted log tables, so tbl_accounts is seeded
                    ' even though it is created after them.
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_accounts ( " & _
                        "account_name varchar(128) NOT NULL, " & _
                        "description varchar(1024), " & _
                        "street varchar(128), " & _
                        "city varchar(128), " & _
                        "state varchar(64), " & _
                        "postal_code varchar(32), " & _
                        "country varchar(64), " & _
                        "PRIMARY KEY ( account_name )) "
                    cmd.ExecuteNonQuery()

                    'pre fill the last update table
                    currentTable = "prefill"
                    ' Runs only after every CREATE TABLE has succeeded. The names are joined
                    ' straight into the SQL text, which works because they are the fixed literals
                    ' added above and contain no quotes. DATE() is evaluated by the database for
                    ' each insert. With the 13 names listed in this method, 13 rows are written.
                    For Each tableName In tableList
                        cmd.CommandText = "insert into tbl_last_update (table_name,timestamp) values ( '" & tableName & "',DATE() )"
                        cmd.ExecuteNonQuery()
                    Next

                Catch e As Exception
                    ' The Length Integer is converted to Boolean, so any non-empty name counts as
                    ' True. For example, if creating tbl_media throws, ErrorMsg becomes "Error
                    ' creating table tbl_media!", then a line break and the exception's own
                    ' message.
                    If currentTable.Length Then
                        If (currentTable = "prefill") Then
                            result.ErrorMsg = "Error adding row to tbl_last_update!" & vbCrLf
                        Else
                            result.ErrorMsg = "Error creating table " & currentTable & "!" & vbCrLf
                        End If
                    Else
                        result.ErrorMsg = "Error creating database " & DBFileName & "!" & vbCrLf
                    End If
                    result.ErrorMsg += e.Message
                    result.Success = False
                End Try

                ' Reached on both success and failure because the catch does not return; the Using
                ' blocks then dispose cmd and cn.
                cn.Close()
            End Using
        End Using   ' DB
        ' Returned after both Using blocks have ended, so the connection is already released when
        ' the caller sees the result.
        Return result
    End Function

    ''' <summary>
    ''' Create a new database file.
    ''' </summary>
    Public Shared Function CreateAdminDB(ByVal DBFileName As String) As DBResult

        ' Follows the same delete, create and seed sequence as CreateSiteDB, with the admin table
        ' set and its own seeding list.
        Dim result As DBResult = New DBResult
        result.Success = True
        result.ErrorMsg = ""
        ' Stays empty until the first table step, so a failure of CREATE DATABASE is reported with
        ' the file name rather than a table.
        Dim currentTable As String = ""

        Dim tableList As List(Of String) = New List(Of String)

        ' As in CreateSiteDB, a file that cannot be deleted ends the call with the exception text
        ' before any connection is made.
        Try
            If (System.IO.File.Exists(DBFileName)) Then
                System.IO.File.Delete(DBFileName)
            End If
        Catch ex As Exception
            result.ErrorMsg = ex.Message
            result.Success = False
            Return result
        End Try

        Using cn As New VistaDBConnection()
            Using cmd As New VistaDBCommand("", cn)
                Try

                    ' Uses the same quote doubling as CreateSiteDB. No reset of currentTable is
                    ' needed because it is still empty from its declaration.
                    cmd.CommandText = "CREATE DATABASE '" & Replace(DBFileName, "'", "''") & "';"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_admin_user"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                    "CREATE TABLE tbl_admin_user ( " & _
                        "name varchar(32) NOT NULL , " & _
                        "password varchar(32), " & _
                        "description varchar(1024), " & _
                        "privilege char(1), " & _
                        "logged_in char(1)," & _
                        "PRIMARY KEY (name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_site"
                    tableList.Add(currentTable)
                    ' site_name is the key, so each site has exactly one row. cassini_port
                    ' defaults to 0 when an insert leaves it out.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_site( " & _
                        "site_name varchar(64) NOT NULL, " & _
                        "site_address varchar(128), " & _
                        "site_local_path varchar(128), " & _
                        "db_fullname varchar(128), " & _
                        "db_connect_str varchar(128), " & _
                        "db_type varchar(16), " & _
                        "server_type varchar(16), " & _
                        "cassini_guid varchar(128), " & _
                        "cassini_port int default 0," & _
                        "PRIMARY KEY(site_name))"

                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_sys_config"
                    tableList.Add(currentTable)
                    ' config_id is an identity column, so every insert adds a new row with the
                    ' next number; nothing in this schema limits the table to one configuration
                    ' row.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_sys_config ( " & _
                        "config_id int NOT NULL IDENTITY(1,1), " & _
                        "email_smtp_server varchar(128), " & _
                        "email_from_addr varchar(128), " & _
                        "email_enabled char(1), " & _
                        "ftp_server varchar(128), " & _
                        "ftp_username varchar(64), " & _
                        "ftp_password varchar(32), " & _
                        "ftp_local_path varchar(128), " & _
                        "db_location varchar(128), " & _
                        "days_keep_control_log int, " & _
                        "mib_path varchar(128), " & _
                        "db_backup_path varchar(128), " & _
                        "db_pack_days int, " & _
                        "db_backup_days int, " & _
                        "scan_minutes int, " & _
                        "log_repository varchar(128), " & _
                        "snmp_ver_string varchar(128), " & _
                        "snmp_username varchar(32), " & _
                        "snmp_password varchar(32), " & _
                        "snmp_community  varchar(32), " & _
                        "snmp_timeout int, " & _
                        "snmp_max_retries int, " & _
                        "automode_enabled char(1), " & _
                        "max_downloads int, " & _
                        "days_keep_play_count int, " & _
                        "days_keep_download int, " & _
                        "days_keep_admin int," & _
                        "PRIMARY KEY ( config_id ))"
                    cmd.ExecuteNonQuery()

                    'tbl_admin_notifications
                    currentTable = "tbl_admin_notifications"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_admin_notifications ( " & _
                        "email varchar(128), " & _
                        "enable char(1), " & _
                        "notify_options text," & _
                        "PRIMARY KEY (email))"
                    cmd.ExecuteNonQuery()

                    'tbl_customer
                    currentTable = "tbl_customer"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_customer ( " & _
                        "customer_id int NOT NULL IDENTITY(1,1), " & _
                        "customer_name varchar(128), " & _
                        "street varchar(32), " & _
                        "city varchar(32), " & _
                        "state varchar(32), " & _
                        "zip varchar(32), " & _
                        "contact_name varchar(48), " & _
                        "phone varchar(32), " & _
                        "description varchar(1024),PRIMARY KEY(customer_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_control_log"
                    tableList.Add(currentTable)
                    ' site_name is NOT NULL here, so every control-log row must name a site, while
                    ' player_id may be empty. log_id is generated.
                    cmd.CommandText = _
                    "CREATE TABLE tbl_control_log ( " & _
                    "log_id int NOT NULL IDENTITY(1,1), " & _
                    "site_name varchar(32) NOT NULL, " & _
                    "player_id varchar(32), " & _
                    "timestamp DateTime, " & _
                    "logtype varchar(32), " & _
                    "command_code varchar(48), " & _
                    "command_name varchar(48), " & _
                    "message varchar(512), " & _
                    "PRIMARY KEY (log_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_admin_log"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_admin_log ( " & _
                        "log_id int NOT NULL IDENTITY(1,1), " & _
                        "timestamp DateTime, " & _
                        "logtype varchar(32), " & _
                        "message varchar(512), " & _
                        "PRIMARY KEY (log_id))"
                    cmd.ExecuteNonQuery()


                    currentTable = "tbl_pcountsummary"
                    tableList.Add(currentTable)
                    ' log_id is generated. Nothing else is unique, so several summary rows may
                    ' share a player and a file.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_pcountsummary ( " & _
                        "log_id int NOT NULL IDENTITY(1,1), " & _
                        "player_id varchar(32), " & _
                        "player_name varchar(32), " & _
                        "file_name varchar(32), " & _
                        "start_timestamp DateTime, " & _
                        "end_timestamp DateTime, " & _
                        "play_count int, " & _
                        "PRIMARY KEY ( log_id ))"
                    cmd.ExecuteNonQuery()


                    currentTable = "tbl_last_update"
                    ' Unlike in CreateSiteDB, tbl_last_update is created last and is not added to
                    ' tableList, so it gets no row of its own. The seeding below writes 8 rows,
                    ' one for each table listed above.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_last_update ( " & _
                        "table_name varchar(32), " & _
                        "timestamp DateTime, " & _
                        "PRIMARY KEY (table_name))"
                    cmd.ExecuteNonQuery()

                    'pre fill the last update table
                    currentTable = "prefill"
                    ' Must follow the CREATE TABLE for tbl_last_update, which is why this loop
                    ' comes last. The names are the fixed literals added above.
                    For Each tableName In tableList
                        cmd.CommandText = "insert into tbl_last_update (table_name,timestamp) values ( '" & tableName & "',DATE() )"
                        cmd.ExecuteNonQuery()
                    Next

                Catch e As Exception
                    ' This catch has no separate prefill branch, so a failing insert is reported
                    ' as "Error creating table prefill!", followed by a line break and the
                    ' exception text.
                    If currentTable.Length Then
                        result.ErrorMsg = "Error creating table " & currentTable & "!" & vbCrLf
                    Else
                        result.ErrorMsg = "Error creating database " & DBFileName & "!" & vbCrLf
                    End If
                    result.ErrorMsg += e.Message
                    result.Success = False
                End Try

                ' Runs on both paths before disposal, as in CreateSiteDB.
                cn.Close()
            End Using
        End Using   ' DB
        ' Success stays True only if the delete step and every statement completed.
        Return result
    End Function

    ''' <summary>
    ''' Create a new CallHome DB file.
    ''' </summary>
    Public Shared Function CreateCallHomeBasicDB(ByVal DBFileName As String) As DBResult
        ' Builds the same tables in the same order as CreateSiteDB, plus tbl_ch_current and
        ' tbl_dl_request_log, with the same error handling and messages.
        Dim result As DBResult = New DBResult
        result.Success = True
        result.ErrorMsg = ""
        Dim currentTable As String = ""

        Dim tableList As List(Of String) = New List(Of String)

        ' Removes any existing file first; if the delete throws, the call returns with the
        ' exception message and no database is created.
        Try
            If (System.IO.File.Exists(DBFileName)) Then
                System.IO.File.Delete(DBFileName)
            End If
        Catch ex As Exception
            result.Success = False
            result.ErrorMsg = ex.Message
            Return result
        End Try

        Using cn As New VistaDBConnection()
            Using cmd As New VistaDBCommand("", cn)
                Try
                    currentTable = ""
                    ' Doubles single quotes so the path stays a valid SQL literal, as in
                    ' CreateSiteDB; a failure here is reported with the file name because
                    ' currentTable is empty.
                    cmd.CommandText = "CREATE DATABASE '" & Replace(DBFileName, "'", "''") & "';"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_player_info"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_player_info ( " & _
                        "player_id varchar(32) NOT NULL, " & _
                        "player_name varchar(64), " & _
                        "description varchar(1024), " & _
                        "street varchar(128), " & _
                        "city varchar(128), " & _
                        "state varchar(64), " & _
                        "postal_code varchar(32), " & _
                        "country varchar(64), " & _
                        "timezone varchar(32), " & _
                        "player_ip varchar(15), " & _
                        "port int default 0, " & _
                        "custom_field_1 varchar(128), " & _
                        "custom_field_2 varchar(128), " & _
                        "media_playlist text, " & _
                        "browser_playlist text, " & _
                        "existing_list text, " & _
                        "download_schedule text, " & _
                        "content_name varchar(64), " & _
                        "player_group varchar(64), " & _
                        "am_options text, " & _
                        "player_type varchar(32), " & _
                        "player_config text, " & _
                        "priority_content_name varchar(64), " & _
                        "PRIMARY KEY ( player_id )) "
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_player_state"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_player_state ( " & _
                        "player_id varchar(32) NOT NULL, " & _
                        "existing_files text, " & _
                        "media_playlist text, " & _
                        "browser_playlist text, " & _
                        "resolution varchar(32), " & _
                        "sync char(1), " & _
                        "PRIMARY KEY ( player_id )) "
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_group_info"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_group_info ( " & _
                        "group_name varchar(64) NOT NULL, " & _
                        "description varchar(1024), " & _
                        "PRIMARY KEY (group_name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_groups"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_groups ( " & _
                        "group_name varchar(64) NOT NULL, " & _
                        "player_id varchar(32), " & _
                        "PRIMARY KEY (group_name,player_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_content_info"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_content_info (" & _
                        "content_name varchar(64) NOT NULL," & _
                        "description varchar(1024)," & _
                        "timestamp DateTime," & _
                        "content_size bigint," & _
                        "content_hr_size varchar(16)," & _
                        "file_count int," & _
                        "default_pl varchar(64)," & _
                        "PRIMARY KEY(content_name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_playlist_info"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_playlist_info (" & _
                        "content_name varchar(64) NOT NULL," & _
                        "playlist_name varchar(64) NOT NULL," & _
                        "description varchar(1024)," & _
                        "media_playlist text," & _
                        "browser_playlist text," & _
                        "PRIMARY KEY(playlist_name,content_name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_schedule_info"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_schedule_info ( " & _
                        "schedule_id int NOT NULL IDENTITY(1,1), " & _
                        "content_name varchar(64), " & _
                        "playlist_name varchar(64), " & _
                        "schedule_data text, " & _
                        "isDefault char(1), " & _
                        "start_date DateTime, " & _
                        "PRIMARY KEY (schedule_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_last_update"
                    ' Listed so that tbl_last_update also records a row for itself, matching
                    ' CreateSiteDB.
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_last_update ( " & _
                        "table_name varchar(32), " & _
                        "timestamp DateTime, " & _
                        "PRIMARY KEY (table_name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_site_user"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_site_user ( " & _
                        "name varchar(32) NOT NULL , " & _
                        "password varchar(32), " & _
                        "description varchar(1024), " & _
                        "privilege char(1), " & _
                        "logged_in char(1)," & _
                        "PRIMARY KEY (name))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_site_notifications"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_site_notifications ( " & _
                        "email varchar(128), " & _
                        "enable char(1), " & _
                        "notify_options text," & _
                        "PRIMARY KEY (email))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_media"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_media ( " & _
                        "media_id int NOT NULL IDENTITY(1,1), " & _
                        "file_name varchar(128), " & _
                        "file_path varchar(128), " & _
                        "use_system_server char(1), " & _
                        "media_server varchar(128), " & _
                        "media_type varchar(16), " & _
                        "media_size int, " & _
                        "description varchar(1024), " & _
                        "preview_path varchar(128), " & _
                        "preview_enable char(1), " & _
                        "media_hr_size varchar(16), " & _
                        "media_account varchar(128), " & _
                        "PRIMARY KEY (media_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_template"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_template ( " & _
                        "template_name varchar(64), " & _
                        "description varchar(1024), " & _
                        "template_data text, " & _
                        "PRIMARY KEY (template_name))"
                    cmd.ExecuteNonQuery()

                    ' log not part of update
                    currentTable = "tbl_player_log"
                    ' As in CreateSiteDB, neither this table nor tbl_download_log is added to
                    ' tableList, so neither gets a tbl_last_update row.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_player_log ( " & _
                        "log_id int NOT NULL IDENTITY(1,1), " & _
                        "player_id varchar(12), " & _
                        "log_type int, " & _
                        "timestamp DateTime, " & _
                        "message varchar(256), " & _
                        "rec_timestamp DateTime, " & _
                        "PRIMARY KEY (log_id))"
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_download_log"
                    cmd.CommandText = _
                        "CREATE TABLE tbl_download_log ( " & _
                        "log_id int NOT NULL IDENTITY(1,1), " & _
                        "player_id varchar(32) NOT NULL, " & _
                        "file_name varchar(128), " & _
                        "file_size int, " & _
                        "timestamp DateTime, " & _
                        "PRIMARY KEY (log_id))"
                    cmd.ExecuteNonQuery()

                    'tbl_accounts
                    currentTable = "tbl_accounts"
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_accounts ( " & _
                        "account_name varchar(128) NOT NULL, " & _
                        "description varchar(1024), " & _
                        "street varchar(128), " & _
                        "city varchar(128), " & _
                        "state varchar(64), " & _
                        "postal_code varchar(32), " & _
                        "country varchar(64), " & _
                        "PRIMARY KEY ( account_name )) "
                    cmd.ExecuteNonQuery()

                    ' Callhome specific tables
                    'tbl_ch_current
                    currentTable = "tbl_ch_current"
                    ' Keyed by player_id, so there is at most one row per player. Because it is
                    ' added to tableList it is seeded, unlike tbl_dl_request_log below.
                    tableList.Add(currentTable)
                    cmd.CommandText = _
                        "CREATE TABLE tbl_ch_current ( " & _
                        "player_id varchar(32) NOT NULL, " & _
                        "existing_files text, " & _
                        "media_playlist text, " & _
                        "browser_playlist text, " & _
                        "resolution varchar(32), " & _
                        "sync char(1), " & _
                        "last_call_in DateTime, " & _
                        "downloading char(1), " & _
                        "download_list text, " & _
                        "player_config text, " & _
                        "PRIMARY KEY (player_id)) "
                    cmd.ExecuteNonQuery()

                    currentTable = "tbl_dl_request_log"
                    ' Not added to tableList, so like the other log tables it gets no
                    ' tbl_last_update row. log_id is generated, and player_id must be present.
                    cmd.CommandText = _
                        "CREATE TABLE tbl_dl_request_log ( " & _
                        "log_id int NOT NULL IDENTITY(1,1), " & _
                        "player_id varchar(32) NOT NULL, " & _
                        "file_name varchar(128), " & _
                        "file_size int, " & _
                        "timestamp DateTime, " & _
                        "request_url varchar(255), " & _
                        "request_ip varchar(32), " & _
                        "PRIMARY KEY (log_id))"
                    cmd.ExecuteNonQuery()


                    'pre fill the last update table
                    currentTable = "prefill"
                    ' Seeds 14 rows: the 13 names shared with CreateSiteDB plus tbl_ch_current.
                    For Each tableName In tableList
                        cmd.CommandText = "insert into tbl_last_update (table_name,timestamp) values ( '" & tableName & "',DATE() )"
                        cmd.ExecuteNonQuery()
                    Next

                Catch e As Exception
                    ' Chooses among three messages: the database-level message when currentTable
                    ' is empty, the tbl_last_update message for "prefill", and otherwise the table
                    ' name. The exception text is appended after a line break.
                    If currentTable.Length Then
                        If (currentTable = "prefill") Then
                            result.ErrorMsg = "Error adding row to tbl_last_update!" & vbCrLf
                        Else
                            result.ErrorMsg = "Error creating table " & currentTable & "!" & vbCrLf
                        End If
                    Else
                        result.ErrorMsg = "Error creating database " & DBFileName & "!" & vbCrLf
                    End If
                    result.ErrorMsg += e.Message
                    result.Success = False
                End Try

                ' Reached whether or not a step failed, since the catch does not return.
                cn.Close()
            End Using
        End Using   ' DB
        ' The caller gets a DBResult, never an exception, from this function's own steps.
        Return result
    End Function

End Class
