' Creates, checks and upgrades the VistaDB database file that holds the player, playlist, media,
' schedule, template, configuration, log and group tables. CreateQSDB deletes any existing file
' and builds a fresh database with every table. UpgradeDB opens an existing file and adds any of
' the four version 2.0 tables that are missing, and VerifyDB only confirms that the file exists.
' Results come back as a DBResult or a Boolean rather than as exceptions, so callers must check
' them. The CREATE TABLE text for tbl_schedules2, tbl_music, tbl_group_info and tbl_groups appears
' in both CreateQSDB and UpgradeDB and has to stay identical so new and upgraded files match.
Imports VistaDB
Imports VistaDB.Provider
Imports TorriLix


Public Class DatabaseManager

    ''' <summary>
    ''' Success starts False here, but each method sets it True first and clears it on error;
    ''' ErrorMsg holds the text describing that error.
    ''' </summary>
    Public Class DBResult
        Public Success As Boolean = False
        Public ErrorMsg As String = ""
    End Class

    ''' <summary>
    ''' This is destructive: any existing file at DBFileName is removed first. All creation steps
    ''' run in one Try, so the first failing statement stops the rest, any tables already created
    ''' stay in the file, and Success is False.
    ''' </summary>
    Public Shared Function CreateQSDB(ByVal DBFileName As String) As DBResult
        Dim res As New DBResult
        res.Success = True
        res.ErrorMsg = ""

        Dim currTable As String = ""
        Dim tables As New List(Of String)

        Try
            ' If the delete fails, for example because the file is locked, the method returns at
            ' once and no database is attempted.
            If IO.File.Exists(DBFileName) Then
                'delete existing file
                IO.File.Delete(DBFileName)
            End If
        Catch ex As Exception
            res.Success = False
            res.ErrorMsg = ex.Message
            Return res
        End Try

        ' Single quotes are doubled because the name is embedded in a quoted SQL literal; a'b.vdb
        ' becomes 'a''b.vdb' in the CREATE DATABASE statement.
        Dim processedDBFileName As String = DBFileName.Replace("'", "''")

        ' The connection gets no connection string; the database is created by the command text
        ' itself.
        Using conn As New VistaDB.Provider.VistaDBConnection

            Using cmd As New VistaDB.Provider.VistaDBCommand("", conn)
                Try
                    'create database
                    currTable = ""
                    ' currTable is still empty during this step, which the Catch uses to report a
                    ' database-creation error rather than a table error.
                    cmd.CommandText = ("CREATE DATABASE '" & processedDBFileName & "';")
                    cmd.ExecuteNonQuery()

                    ' Each step records its table name in currTable before executing, so the Catch
                    ' can name the table whose CREATE failed.
                    currTable = "tbl_player_info"
                    tables.Add(currTable)
                    ' player_mac is the key, so each player has one row; its playlists, layout and
                    ' file lists are stored as columns on that row.
                    cmd.CommandText = "CREATE TABLE tbl_player_info ( player_mac varchar(64) NOT NULL, player_ip varchar(15), player_port int default 0, player_name varchar(64), description varchar(1024), custom_field_1 varchar(128), custom_field_2 varchar(128), download_schedule text, content_name varchar(64), player_type varchar(32), existing_files text, media_playlist text, browser_playlist text, resolution varchar(32), sync char(1), loaded_layout varchar(64), pl_changed char(1), layout_changed char(1), PRIMARY KEY (player_mac)) "
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_playlist_info"
                    tables.Add(currTable)
                    cmd.CommandText = "CREATE TABLE tbl_playlist_info (playlist_name varchar(64) NOT NULL,description varchar(1024),media_playlist text,browser_playlist text,preview_id varchar(32),PRIMARY KEY(playlist_name))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_schedule_info"
                    tables.Add(currTable)
                    ' IDENTITY(1,1) numbers schedules from 1 upward, so inserts do not supply
                    ' schedule_id.
                    cmd.CommandText = "CREATE TABLE tbl_schedule_info ( schedule_id int NOT NULL IDENTITY(1,1), content_name varchar(64), playlist_name varchar(64), schedule_data text, isDefault char(1), start_date DateTime, PRIMARY KEY (schedule_id))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_media"
                    tables.Add(currTable)
                    ' file_name alone is the key, so two files with the same name in different
                    ' paths cannot both be stored. media_size is bigint, so sizes above the int
                    ' limit of 2,147,483,647 bytes fit; tbl_images and tbl_music use int.
                    cmd.CommandText = "CREATE TABLE tbl_media ( file_name varchar(256) NOT NULL, file_path varchar(512), use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size bigint, description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), media_account varchar(128), preview_id varchar(32), duration int, PRIMARY KEY (file_name))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_template"
                    tables.Add(currTable)
                    cmd.CommandText = "CREATE TABLE tbl_template ( template_name varchar(64), description varchar(1024), template_data text, template_base text, preview_id varchar(32), PRIMARY KEY (template_name))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_player_log"
                    ' The log tables use IDENTITY keys, so rows are numbered in insertion order.
                    cmd.CommandText = "CREATE TABLE tbl_player_log ( log_id int NOT NULL IDENTITY(1,1), player_id varchar(12), log_type int, timestamp DateTime, message varchar(256), rec_timestamp DateTime, PRIMARY KEY (log_id))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_download_log"
                    cmd.CommandText = "CREATE TABLE tbl_download_log ( log_id int NOT NULL IDENTITY(1,1), player_id varchar(32) NOT NULL, file_name varchar(128), file_size int, timestamp DateTime, PRIMARY KEY (log_id))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_sys_config"
                    tables.Add(currTable)
                    cmd.CommandText = "CREATE TABLE tbl_sys_config ( config_id int NOT NULL IDENTITY(1,1), email_smtp_server varchar(128), email_from_addr varchar(128), email_enabled char(1), ftp_server varchar(128), ftp_username varchar(64), ftp_password varchar(32), ftp_local_path varchar(128), db_location varchar(128), days_keep_control_log int, mib_path varchar(128), db_backup_path varchar(128), db_pack_days int, db_backup_days int, scan_minutes int, log_repository varchar(128), snmp_ver_string varchar(128), snmp_username varchar(32), snmp_password varchar(32), snmp_community  varchar(32), snmp_timeout int, snmp_max_retries int, automode_enabled char(1), max_downloads int,PRIMARY KEY ( config_id ))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_images"
                    tables.Add(currTable)
                    cmd.CommandText = "CREATE TABLE tbl_images( file_name varchar(256) NOT NULL, file_path varchar(512), use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), media_account varchar(128), preview_id varchar(32), PRIMARY KEY (file_name))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_channel_info"
                    tables.Add(currTable)
                    cmd.CommandText = "CREATE TABLE tbl_channel_info ( channel_name varchar(64), channel_type varchar(32), description varchar(1024), channel_data varchar(1024), PRIMARY KEY (channel_name))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_button_configs"
                    tables.Add(currTable)
                    cmd.CommandText = "CREATE TABLE tbl_button_configs ( config_name varchar(64), description varchar(1024), config_data text, PRIMARY KEY (config_name))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_schedules"
                    tables.Add(currTable)
                    cmd.CommandText = "CREATE TABLE tbl_schedules (schedule_name varchar(64) NOT NULL,description varchar(1024),schedule_data text,PRIMARY KEY(schedule_name))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_music"
                    tables.Add(currTable)
                    cmd.CommandText = "CREATE TABLE tbl_music ( file_name varchar(256) NOT NULL, file_path varchar(512), use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), media_account varchar(128), preview_id varchar(32), duration int, PRIMARY KEY (file_name))"
                    cmd.ExecuteNonQuery()


                    currTable = "tbl_schedules2"
                    tables.Add(currTable)
                    ' Has the same layout as tbl_schedules; this DDL must match the copy in
                    ' UpgradeDB.
                    cmd.CommandText = "CREATE TABLE tbl_schedules2 (schedule_name varchar(64) NOT NULL,description varchar(1024),schedule_data text,PRIMARY KEY(schedule_name))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_group_info"
                    tables.Add(currTable)
                    cmd.CommandText = "CREATE TABLE tbl_group_info ( group_name varchar(64), description text, PRIMARY KEY (group_name))"
                    cmd.ExecuteNonQuery()

                    currTable = "tbl_groups"
                    tables.Add(currTable)
                    ' The composite key lets a player belong to many groups, but only once per
                    ' group.
                    cmd.CommandText = "CREATE TABLE tbl_groups ( group_name varchar(64), player_id varchar(32), PRIMARY KEY (group_name,player_id))"
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    ' An empty currTable means the CREATE DATABASE step failed; that message uses
                    ' the name as passed in, without doubled quotes.
                    If currTable.Length <> 0 Then
                        If currTable = "prefill" Then
                            res.ErrorMsg = "Error adding row to tbl_last_update!" & vbCrLf
                        Else
                            res.ErrorMsg = "Error creating table " & currTable & "!" & vbCrLf
                        End If
                    Else
                        res.ErrorMsg = "Error creating database " & DBFileName & "!" & vbCrLf
                    End If
                    ' The exception text follows the step description, so the caller sees both
                    ' which step failed and why.
                    res.ErrorMsg += ex.Message
                    res.Success = False
                End Try
                conn.Close()
            End Using
        End Using
        Return res
    End Function


    ''' <summary>
    ''' Checks only that the file exists and does not inspect the schema. A missing file, or an
    ''' exception from File.Exists, gives Success False with a message.
    ''' </summary>
    Public Shared Function VerifyDB(ByVal DBFileName As String) As DBResult
        Dim res As New DBResult
        res.Success = True
        res.ErrorMsg = ""

        Dim tables As New List(Of String)

        'check if db exists
        Try
            If (IO.File.Exists(DBFileName) = False) Then
                res.Success = False
                res.ErrorMsg = "Database file does not exist"
            End If
        Catch ex As Exception
            res.Success = False
            res.ErrorMsg = ex.Message
        End Try

        If Not res.Success Then
            Return res
        End If

        Return res
    End Function

    ''' <summary>
    ''' Returns False when the file is missing. Otherwise it opens the file and, for each of the
    ''' four version 2.0 tables, reads the TABLES schema and creates the table only if no TABLE_NAME
    ''' matches. Each table has its own Try, so a failure on one sets the result to False while the
    ''' others are still attempted. Running it again on an up-to-date file creates nothing and
    ''' returns True.
    ''' </summary>
    Public Shared Function UpgradeDB(ByVal DBFullName As String, ByVal appProductVersion As String) As Boolean
        Dim res As Boolean = True

        Try
            If (IO.File.Exists(DBFullName) = False) Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

        ' The same "Data Source=" string is used to open the VistaDB connection below.
        Dim dbConnStr As String = "Data Source=" & DBFullName
        Dim dbi As New DBILocal(dbConnStr)

        Using conn As New VistaDBConnection(dbConnStr)

            Using cmd As New VistaDBCommand("", conn)
                Try
                    conn.Open()
                    'version 2.0 changes
                    'add table tbl_schedules2
                    'add table tbl_music
                    'add table tbl_group_info
                    'add table tbl_groups

                    Try
                        Dim bTableExists As Boolean = False
                        ' The schema is read again for each table, so each check sees the tables
                        ' as they stand at that point.
                        Dim dt As DataTable = conn.GetSchema("TABLES")
                        For Each dr As DataRow In dt.Rows
                            ' The match is on the exact table name, compared with =.
                            If CStr(dr("TABLE_NAME")) = "tbl_schedules2" Then
                                bTableExists = True
                                Exit For
                            End If
                        Next
                        If Not bTableExists Then
                            'create table
                            cmd.CommandText = "CREATE TABLE tbl_schedules2 (schedule_name varchar(64) NOT NULL,description varchar(1024),schedule_data text,PRIMARY KEY(schedule_name))"
                            cmd.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        res = False
                    End Try

                    Try
                        Dim bTableExists As Boolean = False
                        Dim dt As DataTable = conn.GetSchema("TABLES")
                        For Each dr As DataRow In dt.Rows
                            If CStr(dr("TABLE_NAME")) = "tbl_music" Then
                                bTableExists = True
                                Exit For
                            End If
                        Next
                        If Not bTableExists Then
                            'create table
                            cmd.CommandText = "CREATE TABLE tbl_music ( file_name varchar(256) NOT NULL, file_path varchar(512), use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), media_account varchar(128), preview_id varchar(32), duration int, PRIMARY KEY (file_name))"
                            cmd.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        res = False
                    End Try

                    Try
                        Dim bTableExists As Boolean = False
                        Dim dt As DataTable = conn.GetSchema("TABLES")
                        For Each dr As DataRow In dt.Rows
                            If CStr(dr("TABLE_NAME")) = "tbl_group_info" Then
                                bTableExists = True
                                Exit For
                            End If
                        Next
                        If Not bTableExists Then
                            'create table
                            cmd.CommandText = "CREATE TABLE tbl_group_info ( group_name varchar(64), description text, PRIMARY KEY (group_name))"
                            cmd.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        res = False
                    End Try

                    Try
                        Dim bTableExists As Boolean = False
                        Dim dt As DataTable = conn.GetSchema("TABLES")
                        For Each dr As DataRow In dt.Rows
                            If CStr(dr("TABLE_NAME")) = "tbl_groups" Then
                                bTableExists = True
                                Exit For
                            End If
                        Next
                        If Not bTableExists Then
                            'create table
                            cmd.CommandText = "CREATE TABLE tbl_groups ( group_name varchar(64), player_id varchar(32), PRIMARY KEY (group_name,player_id))"
                            cmd.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        res = False
                    End Try

                Catch ex As Exception
                    ' Reached when the connection cannot be opened; in that case no table is
                    ' checked.
                    res = False
                End Try

                conn.Close()
            End Using
        End Using

        Return res
    End Function


End Class
