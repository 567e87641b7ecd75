' Holds fixed identifiers and enumerations shared across the client: Guid values for
' computer-screen data tiles, context menu categories, commands, system categories and grid
' controls, plus enums for tile layout, tile kinds and icons, and a few display defaults. Each
' Guid field is parsed from its string once, when the module is first initialized, and keeps that
' value for the life of the process. Two read-only dictionaries translate between the
' ComputerScreenDataTile enum and the tile Guid fields in both directions. They are built lazily
' from those fields on first access, so no particular call order is needed before reading them.
#Region " Imports "

Imports System.Collections.ObjectModel
Imports EvvaLinCommon

#End Region

Namespace Classes

#Region " Constants "

''' <summary>
''' Every member of a module is shared. Code that can see the IxbeDor.Classes namespace can use
''' these members without the module name.
''' </summary>
Public Module Constants

#Region " Constants "

#Region " Data Tile Lookup "

    '''<summary>
    ''' Common agent status data tile ID.
    ''' </summary>
    Public ReadOnly AgentStatusTileGUID As Guid = New Guid("981cd3e1-dc08-4748-83fe-7f25c577b4c2")

    '''<summary>
    ''' Common alerts data tile ID.
    ''' </summary>
    Public ReadOnly AlertsTileGUID As Guid = New Guid("06f4e943-e426-4c36-b3f9-4c6e175fcfb8")

    '''<summary>
    ''' Common antivirus data tile ID.
    ''' </summary>
    Public ReadOnly AntivirusTileGUID As Guid = New Guid("04386199-9b6f-49d1-879c-cfa55f1ac178")

    '''<summary>
    ''' Action tile command ID.
    ''' </summary>
    Public ReadOnly CommandsTileGUID As Guid = New Guid("f65293bc-8adb-48ce-9375-26c6dd28b516")

    '''<summary>
    ''' Common effective policy data tile ID.
    ''' </summary>
    Public ReadOnly EffectivePolicyTileGUID As Guid = New Guid("ec3ca6f9-e864-468d-b4d6-55928892cc8f")

    '''<summary>
    ''' Common extra data fields data tile ID.
    ''' </summary>
    Public ReadOnly ExtraDataFieldsTileGUID As Guid = New Guid("46c71bb1-2517-4de1-a8f2-c3601be06583")

    '''<summary>
    ''' Common hardware data tile ID.
    ''' </summary>
    Public ReadOnly HardwareTileGUID As Guid = New Guid("a176e356-c35f-4be4-bb0f-cd64278b721b")

    '''<summary>
    ''' Common logs data tile ID.
    ''' </summary>
    Public ReadOnly LogsTileGUID As Guid = New Guid("2608eea3-55df-4226-b6a6-eee3937b1a2c")

    '''<summary>
    ''' Common monitors data tile ID.
    ''' </summary>
    Public ReadOnly MonitorsTileGUID As Guid = New Guid("bcf730de-71fc-44f7-b1c3-30a4e6a738ec")

    '''<summary>
    ''' Common network data tile ID.
    ''' </summary>
    Public ReadOnly NetworkTileGUID As Guid = New Guid("7765e09c-efaa-453e-8c20-6e937f88bed3")

    '''<summary>
    ''' Common network probe data tile ID.
    ''' </summary>
    Public ReadOnly NetworkProbeTileGUID As Guid = New Guid("c0ddf942-305b-4f0a-82f9-566717eada71")

    '''<summary>
    ''' Common OS Patches data tile ID.
    ''' </summary>
    Public ReadOnly PatchingTileGUID As Guid = New Guid("fbec4bf2-e13c-4dd8-a71a-f34c0bdce4e0")

    '''<summary>
    ''' Common processes data tile ID.
    ''' </summary>
    Public ReadOnly ProcessesTileGUID As Guid = New Guid("1b9f6f12-7fb1-43ce-8e2c-b94a611c5728")

    '''<summary>
    ''' Common backup data tile ID.
    ''' </summary>
    Public ReadOnly RemoteBackupTileGUID As Guid = New Guid("b518c932-cdf6-434f-a612-472cfa6c1ce7")

    '''<summary>
    ''' Common roles data tile ID.
    ''' </summary>
    Public ReadOnly RolesTileGUID As Guid = New Guid("3aa1485d-4e24-432f-bb59-5ffec5c3295d")

    '''<summary>
    ''' Common scripts data tile ID.
    ''' </summary>
    Public ReadOnly ScriptsTileGUID As Guid = New Guid("cbf73a24-e7a5-45c4-b741-d5d468e8c38d")

    '''<summary>
    ''' Common self collection data tile ID.
    ''' </summary>
    Public ReadOnly SelfCollectionTileGUID As Guid = New Guid("6108e3a4-e528-41ee-b228-11466c09e625")

    '''<summary>
    ''' Common services data tile ID.
    ''' </summary>
    Public ReadOnly ServicesTileGUID As Guid = New Guid("bd11ce0f-357a-44e6-8660-5ddbcbff5d0e")

    '''<summary>
    ''' Common software data tile ID.
    ''' </summary>
    Public ReadOnly SoftwareTileGUID As Guid = New Guid("df697047-66d7-495c-9236-61f068ef95a4")

    '''<summary>
    ''' Common startup data tile ID.
    ''' </summary>
    Public ReadOnly StartupTileGUID As Guid = New Guid("0e02dd0f-0ed5-46ca-b3df-8efc48a7c5de")

    '''<summary>
    ''' Common storage data tile ID.
    ''' </summary>
    Public ReadOnly StorageTileGUID As Guid = New Guid("7df25e39-fd26-4ad7-aded-1c8066dc6c44")

    '''<summary>
    ''' Common system data tile ID.
    ''' </summary>
    Public ReadOnly SystemTileGUID As Guid = New Guid("51db4458-d1af-4aff-823e-dd29190c2c20")

    '''<summary>
    ''' Common tickets data tile ID.
    ''' </summary>
    Public ReadOnly TicketsTileGUID As Guid = New Guid("cfd10dc0-41c9-4ed4-8d5b-6c13d8e27920")

    ''' <summary>
    ''' Builds the enum-to-Guid table on the first read of DataTileEnumToGuidDict, not during module
    ''' initialization. ExecutionAndPublication lets exactly one thread run the factory while any
    ''' others wait, so every caller gets the same dictionary instance. If the factory throws, Lazy
    ''' caches that exception and rethrows it on every later access, so one failure makes the table
    ''' unusable for the rest of the process.
    ''' </summary>
    Private ReadOnly _dataTileEnumToGuidDict As New Lazy(Of ReadOnlyDictionary(Of ComputerScreenDataTile, Guid))(
        Function()
            ' Holds one entry for each of the 27 ComputerScreenDataTile members, but some values
            ' repeat. Backup and RemoteBackup both map to RemoteBackupTileGUID, and HardDrives and
            ' Storage both map to StorageTileGUID. LegacyPlugin and GenericPlugin get Nothing,
            ' which for the Guid structure is its default value rather than a null reference. Keys
            ' must stay distinct: a repeated key in this From initializer makes Add throw
            ' ArgumentException when the Lazy first runs.
            Dim d As New Dictionary(Of ComputerScreenDataTile, Guid) From {
                {ComputerScreenDataTile.AgentStatus, AgentStatusTileGUID},
                {ComputerScreenDataTile.Alerts, AlertsTileGUID},
                {ComputerScreenDataTile.AntiVirus, AntivirusTileGUID},
                {ComputerScreenDataTile.Backup, RemoteBackupTileGUID},
                {ComputerScreenDataTile.Commands, CommandsTileGUID},
                {ComputerScreenDataTile.EffectivePolicy, EffectivePolicyTileGUID},
                {ComputerScreenDataTile.ExtraDataFields, ExtraDataFieldsTileGUID},
                {ComputerScreenDataTile.HardDrives, StorageTileGUID},
                {ComputerScreenDataTile.Hardware, HardwareTileGUID},
                {ComputerScreenDataTile.Logs, LogsTileGUID},
                {ComputerScreenDataTile.Monitors, MonitorsTileGUID},
                {ComputerScreenDataTile.Network, NetworkTileGUID},
                {ComputerScreenDataTile.NetworkProbe, NetworkProbeTileGUID},
                {ComputerScreenDataTile.Patching, PatchingTileGUID},
                {ComputerScreenDataTile.Processes, ProcessesTileGUID},
                {ComputerScreenDataTile.RemoteBackup, RemoteBackupTileGUID},
                {ComputerScreenDataTile.Roles, RolesTileGUID},
                {ComputerScreenDataTile.Scripts, ScriptsTileGUID},
                {ComputerScreenDataTile.SelfCollection, SelfCollectionTileGUID},
                {ComputerScreenDataTile.Services, ServicesTileGUID},
                {ComputerScreenDataTile.Software, SoftwareTileGUID},
                {ComputerScreenDataTile.Startup, StartupTileGUID},
                {ComputerScreenDataTile.Storage, StorageTileGUID},
                {ComputerScreenDataTile.System, SystemTileGUID},
                {ComputerScreenDataTile.Tickets, TicketsTileGUID},
                {ComputerScreenDataTile.LegacyPlugin, Nothing},
                {ComputerScreenDataTile.GenericPlugin, Nothing}
            }
            ' ReadOnlyDictionary wraps d rather than copying it. Because d is local to the
            ' factory, no reference remains through which the table could be changed after it is
            ' published.
            Return New ReadOnlyDictionary(Of ComputerScreenDataTile, Guid)(d)
        End Function, System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)

    ''' <summary>
    ''' The first Get triggers the build above. Indexing with a value outside the 27 named members,
    ''' such as the enum default of 0, throws KeyNotFoundException, whereas TryGetValue returns
    ''' False for it. Adding a member to ComputerScreenDataTile without adding an entry here makes
    ''' the indexer throw for that member.
    ''' </summary>
    Public ReadOnly Property DataTileEnumToGuidDict As IReadOnlyDictionary(Of ComputerScreenDataTile, Guid)
        Get
            ' Every call returns the same cached instance, so a caller may keep the reference
            ' instead of reading the property again.
            Return _dataTileEnumToGuidDict.Value
        End Get
    End Property

    ''' <summary>
    ''' Mirrors the table above for turning a tile Guid back into an enum member, and is built
    ''' lazily under the same thread-safety mode with the same exception caching.
    ''' </summary>
    Private ReadOnly _dataTileCoreGuidToEnumDict As New Lazy(Of ReadOnlyDictionary(Of Guid, ComputerScreenDataTile))(
        Function()
            ' Contains 23 entries, one for each tile Guid field, so each Guid appears exactly once
            ' as a key. A shared Guid resolves to a single member: RemoteBackupTileGUID gives
            ' RemoteBackup, and StorageTileGUID gives Storage. A round trip therefore does not
            ' preserve aliases. For example, Backup goes to RemoteBackupTileGUID through the
            ' forward table and comes back as RemoteBackup, and HardDrives comes back as Storage.
            ' Adding Backup here would repeat RemoteBackupTileGUID as a key and throw
            ' ArgumentException, and the two plugin members have no entry.
            Dim d As New Dictionary(Of Guid, ComputerScreenDataTile) From {
                {AgentStatusTileGUID, ComputerScreenDataTile.AgentStatus},
                {AlertsTileGUID, ComputerScreenDataTile.Alerts},
                {AntivirusTileGUID, ComputerScreenDataTile.AntiVirus},
                {CommandsTileGUID, ComputerScreenDataTile.Commands},
                {EffectivePolicyTileGUID, ComputerScreenDataTile.EffectivePolicy},
                {ExtraDataFieldsTileGUID, ComputerScreenDataTile.ExtraDataFields},
                {HardwareTileGUID, ComputerScreenDataTile.Hardware},
                {LogsTileGUID, ComputerScreenDataTile.Logs},
                {MonitorsTileGUID, ComputerScreenDataTile.Monitors},
                {NetworkTileGUID, ComputerScreenDataTile.Network},
                {NetworkProbeTileGUID, ComputerScreenDataTile.NetworkProbe},
                {PatchingTileGUID, ComputerScreenDataTile.Patching},
                {ProcessesTileGUID, ComputerScreenDataTile.Processes},
                {RemoteBackupTileGUID, ComputerScreenDataTile.RemoteBackup},
                {RolesTileGUID, ComputerScreenDataTile.Roles},
                {ScriptsTileGUID, ComputerScreenDataTile.Scripts},
                {SelfCollectionTileGUID, ComputerScreenDataTile.SelfCollection},
                {ServicesTileGUID, ComputerScreenDataTile.Services},
                {SoftwareTileGUID, ComputerScreenDataTile.Software},
                {StartupTileGUID, ComputerScreenDataTile.Startup},
                {StorageTileGUID, ComputerScreenDataTile.Storage},
                {SystemTileGUID, ComputerScreenDataTile.System},
                {TicketsTileGUID, ComputerScreenDataTile.Tickets}
            }
            ' Wraps the local dictionary in the same way as the forward table, so the published
            ' table cannot be modified.
            Return New ReadOnlyDictionary(Of Guid, ComputerScreenDataTile)(d)
        End Function, System.Threading.LazyThreadSafetyMode.ExecutionAndPublication)

    ''' <summary>
    ''' Indexing with a Guid that is not one of the 23 tile fields throws KeyNotFoundException,
    ''' whereas TryGetValue reports False and leaves the out value at the enum default.
    ''' </summary>
    Public ReadOnly Property DataTileCoreGuidToEnumDict As IReadOnlyDictionary(Of Guid, ComputerScreenDataTile)
        Get
            ' Only the first read blocks while the table is built; later reads return the cached
            ' dictionary.
            Return _dataTileCoreGuidToEnumDict.Value
        End Get
    End Property

#End Region

#Region " Context Menu Category Guids "

    ''' <summary>
    ''' Guid fields are Public ReadOnly rather than Const because a Visual Basic Const cannot hold a
    ''' Guid structure. Each New Guid call parses its string while the module is initialized. A
    ''' malformed string would raise FormatException at that point, which surfaces as
    ''' TypeInitializationException on first use of any member of this module.
    ''' </summary>
    Public ReadOnly ClientContextMenuSecondaryCategory As Guid = New Guid("b3cd16e0-353a-4aa2-bfb3-a4f3d0582e79")
    Public ReadOnly ClientContextMenuTransferCommandCategory As Guid = New Guid("e2f40902-ffa3-45a2-939c-461d5b12c13e")
    Public ReadOnly ClientContextMenuObjectSettingsCategory As Guid = New Guid("e5012c5a-98a3-40ad-a258-49cb6635cb2e")

#End Region

#Region " Commands "

#Region " Client Context Commands "

    ''' <summary>
    ''' Guid parsing ignores letter case, so the mix of upper-case and lower-case literals here and
    ''' below has no effect. Two strings that differ only in case produce equal Guid values, and
    ''' equality compares the whole value.
    ''' </summary>
    Public ReadOnly ClientOpenCommandGuid As Guid = New Guid("12991b9c-4958-4c21-b03a-3dfff80d3bbd")
    Public ReadOnly ClientCreateCommandGuid As Guid = New Guid("69626E62-E3F8-4AA5-9C49-F95B4C8D1B97")
    Public ReadOnly ClearAllClientPermissionsCommandGuid As Guid = New Guid("6A433678-9BDF-4FFA-940E-467D2DF8D3C8")
    Public ReadOnly ClearClientPermissionsCommandGuid As Guid = New Guid("ebff3ad8-4090-49f6-9408-ed59eaecf960")
    Public ReadOnly CopyClientPermissionsCommandGuid As Guid = New Guid("c419ec99-de42-4861-a4b2-7a2f0c701603")
    Public ReadOnly SendWebPasswordEmailCommandGuid As Guid = New Guid("d4d53d7d-9cad-4d67-941f-edb6986fe7e2")

    ''' <summary>
    ''' Delete is kept apart from the permission and email identifiers by a blank line only; blank
    ''' lines and regions have no effect on the fields.
    ''' </summary>
    Public ReadOnly DeleteClientCommandGuid As Guid = New Guid("756f8cf9-3105-4e0f-9517-866421a90828")

#End Region

#Region " Location Commands "

    ''' <summary>
    ''' Changing any literal in this file changes the identifier that every lookup receives. Any
    ''' data or message that already carries the old value would then no longer match the field.
    ''' </summary>
    Public ReadOnly LocationOpenCommandGuid As Guid = New Guid("7b0e6178-4d54-4b9c-b5b1-4baa732a5963")
    Public ReadOnly LocationCreateCommandGuid As Guid = New Guid("a0cfe697-f519-4066-9624-2a17db1e8481")
    Public ReadOnly LocationDeleteCommandGuid As Guid = New Guid("5db9b760-f58e-405c-9e1e-57c97dc12879")
    Public ReadOnly ConfigureRouterCommandGuid As Guid = New Guid("31E6D69E-631F-4EB7-BD6F-15ADB7E04E75")

#End Region

#Region " Retired Asset Commands "

    ''' <summary>
    ''' ReadOnly rejects assignment outside module initialization, so these identifiers cannot be
    ''' reassigned at run time and only the literal here sets them.
    ''' </summary>
    Public ReadOnly RetiredAssetsOpenCommandGuid As Guid = New Guid("CED405C2-A20F-45C2-AE0F-1B6709774242")
    Public ReadOnly RetiredAssetsDeleteCommandGuid As Guid = New Guid("FB4D2C8A-94D2-4162-8A2F-90CBA1299FF4")
    Public ReadOnly RetiredAssetsRestoreCommandGuid As Guid = New Guid("CE6BAEB8-70BA-4B0F-83EA-6EFA79CCD317")

#End Region

#Region " Computer Commands "

    ''' <summary>
    ''' Computer-level identifiers continue through several nested regions below. The regions only
    ''' fold text in the editor: they neither group nor scope the fields, which all remain plain
    ''' module members reached the same way.
    ''' </summary>
    Public ReadOnly ComputerOpenCommandGuid As Guid = New Guid("9938CC83-20BC-408D-8C88-2F79FD2EAE27")
    Public ReadOnly ComputerOpenInNewWindowCommandGuid As Guid = New Guid("E1892C02-B665-4EE7-AB78-9DF80FA34174")
    Public ReadOnly ComputerOpenEditConfigWindowCommandGuid As Guid = New Guid("7641CB45-4147-431D-9E5B-D8447D351E3F")
    Public ReadOnly ComputerRetireCommandGuid As Guid = New Guid("fd6cc407-c980-4efc-a9e7-71b496c1fa48")
    Public ReadOnly ComputerDeleteCommandGuid As Guid = New Guid("6c046044-28a8-4431-a943-496c921fc40b")

#Region " Resend "

    ''' <summary>
    ''' Each Resend identifier pairs with one kind of inventory, plus one for everything. The field
    ''' name is the only link shown between each Guid and its kind of data.
    ''' </summary>
    Public ReadOnly ComputerResendEverythingCommandGuid As Guid = New Guid("3EA7FC5E-DE4D-4BFB-8800-F7588311640E")
    Public ReadOnly ComputerResendEventsCommandGuid As Guid = New Guid("F278FEE7-2C18-4981-B1EA-0A7EFA565302")
    Public ReadOnly ComputerResendHardwareCommandGuid As Guid = New Guid("F40DC7C8-D8D3-426F-96D3-46D5A9514D22")
    Public ReadOnly ComputerResendPrintersCommandGuid As Guid = New Guid("63240775-C619-46E5-B74C-DF395799D2B1")
    Public ReadOnly ComputerResendProcessesCommandGuid As Guid = New Guid("11FF3F72-CD9C-4B68-A7DC-0A77907B1F2F")
    Public ReadOnly ComputerResendPatchesCommandGuid As Guid = New Guid("F803FEC7-B941-4D21-9619-AC3D7CF933C7")
    Public ReadOnly ComputerResendServicesCommandGuid As Guid = New Guid("2F242510-6DD8-443E-91C4-FCF5940F8A26")
    Public ReadOnly ComputerResendStartupListCommandGuid As Guid = New Guid("FD86EE3A-21B9-487D-BACC-F6CD22E342E9")
    Public ReadOnly ComputerResendDiskInfoCommandGuid As Guid = New Guid("D4A81D7C-BB6A-4614-ACC0-6F27231FE1E0")
    Public ReadOnly ComputerResendSoftwareCommandGuid As Guid = New Guid("0fdbba19-cef5-4ce8-8b13-993b54de7095")
    Public ReadOnly ComputerResendSystemInfoCommandGuid As Guid = New Guid("cb37e00e-a373-4886-a7e3-353821892aea")
    Public ReadOnly ComputerResendNetworkInfoCommandGuid As Guid = New Guid("166b4d76-1724-44bf-ac57-9bcc3f25e112")

#End Region

    ''' <summary>
    ''' These three sit back in the computer region after the Resend block. A field's position in
    ''' the file has no effect on its value or visibility.
    ''' </summary>
    Public ReadOnly ComputerUpdateConfigCommandGuid As Guid = New Guid("1B2CD1C7-B3DD-408F-9855-DA585DCB62E4")
    Public ReadOnly ComputerOpenRegistryEditorCommandGuid As Guid = New Guid("2a5da553-67a2-4a7b-a5ff-d995f9fc0c78")
    Public ReadOnly ComputerSetWindowsUpdateDefaultsCommandGuid As Guid = New Guid("2a7fd71b-f2c7-444a-be02-4d6d1971a94d")

#Region " Patching "

    ''' <summary>
    ''' The Patching region opened here also encloses the Antivirus block and the Windows Update
    ''' identifiers that follow, through to the Obsolete fields. ComputerScheduleTaskCommandGuid
    ''' falls inside it too, and that nesting has no meaning at run time.
    ''' </summary>
    Public ReadOnly ComputerReattemptFailedPatchesCommandGuid As Guid = New Guid("CA9DC3C5-CADE-4E32-839C-4BC9AAC58D49")
    Public ReadOnly ComputerDeployAllSecurityPatchesCommandGuid As Guid = New Guid("211F15B5-A059-4C56-B26C-694C6719FDE8")
    Public ReadOnly ComputerDeployApprovedPatchesCommandGuid As Guid = New Guid("A75F740C-EAB8-4A00-AF38-A70B4F308A57")

#Region " Antivirus "

    Public ReadOnly ComputerFullSystemVirusScanCommandGuid As Guid = New Guid("061C4423-9F23-4E20-B2E0-F0E8E2D04527")
    Public ReadOnly ComputerUpdateVirusDefsCommandGuid As Guid = New Guid("5F28CA6B-8602-42F9-A3C7-4D934D0359AA")
    Public ReadOnly ComputerScheduleTaskCommandGuid As Guid = New Guid("dbd68047-6219-4631-a854-2c39f08687ce")

#End Region

    ''' <summary>
    ''' Enabling and disabling access are two separate identifiers rather than one value with a
    ''' flag, so each state change is matched by its own Guid.
    ''' </summary>
    Public ReadOnly ComputerDisableAccessToWindowsUpdateCommandGuid As Guid = New Guid("8D4A5722-7C4C-4F81-AA65-2A338155605F")
    Public ReadOnly ComputerEnableAccessToWindowsUpdateCommandGuid As Guid = New Guid("D7EE96D7-B765-4520-A6DC-E541E91D0318")
    Public ReadOnly ComputerForceWindowsUpdateToRunCommandGuid As Guid = New Guid("32D05913-D681-448A-9BC5-C551E0674E04")
    Public ReadOnly ComputerSetWsusServerAddressCommandGuid As Guid = New Guid("B9A5862A-5636-450F-A6F2-EA8B7ED555A9")
    Public ReadOnly ComputerSetWindowsUpdateForEvvaLinOnlyCommandGuid As Guid = New Guid("B23F4F99-847D-4D2F-8651-6E8B50BE5005")
    Public ReadOnly ComputerDisableWindowsUpdateCommandGuid As Guid = New Guid("B21D9BD3-1C7E-4135-BACA-5A43E8D38353")
    Public ReadOnly ComputerInstallWindowsUpdateAgentCommandGuid As Guid = New Guid("6fef129a-4402-4867-91ff-10a2ef0e5fd2")

    ''' <summary>
    ''' Obsolete without its error argument only marks the field. References to it and to the next
    ''' two fields still build but are flagged with the message Deprecated. Each Guid keeps its
    ''' value, so matching an incoming identifier against these fields still works at run time.
    ''' </summary>
    <Obsolete("Deprecated")>
    Public ReadOnly ComputerSetWindowsUpdateToDownloadOnlyCommandGuid As Guid = New Guid("1DBAC16F-8071-460E-BE43-607CDFE316D5")

    <Obsolete("Deprecated")>
    Public ReadOnly ComputerDeployAllPatchesCommandGuid As Guid = New Guid("122E03B4-C9AA-4C7E-8BA2-C71DDE541873")

    <Obsolete("Deprecated")>
    Public ReadOnly ComputerApproveAllPatchesCommandGuid As Guid = New Guid("115BC075-0B76-43BF-9EFD-506FE76DEC9C")

#End Region

#End Region

#Region " Directory Commands "

    ''' <summary>
    ''' Directory identifiers follow. Like every field here they are shared, so one value serves all
    ''' callers for the whole process.
    ''' </summary>
    Public ReadOnly ComputerDownloadFileFromLTShareCommandGuid As Guid = New Guid("F9AC3392-13A2-4783-9A1C-36DFDFE1F14A")
    Public ReadOnly ComputerDownloadFileFromAddressCommandGuid As Guid = New Guid("362CE4D6-5EFD-4F51-A953-8D548C7F37D5")
    Public ReadOnly ComputerFindFileCommandGuid As Guid = New Guid("40999AE7-ECE3-424F-A2BE-EF3CA1BF303F")
    Public ReadOnly ComputerDiskCleanupCommandGuid As Guid = New Guid("ED743278-0352-42CF-A18A-3BD85599E814")
    Public ReadOnly ComputerOpenFileManagerCommandGuid As Guid = New Guid("85EF83B9-5C30-4453-9764-01AC32AB7B82")
    Public ReadOnly ComputerOpenInternetExplorerCommandGuid As Guid = New Guid("E5758B2F-DE56-4661-BA5C-B4C5E2FD708B")
    Public ReadOnly ComputerRunProgramCommandGuid As Guid = New Guid("F7DE773D-D596-4C48-9224-C237051D37E1")
    Public ReadOnly ComputerRequestScreenshotCommandGuid As Guid = New Guid("76222761-AB66-465F-BD1F-90CFAAA82084")
    Public ReadOnly ComputerSendMessageCommandGuid As Guid = New Guid("5CFECEBD-FE35-4CF5-902F-B8F17D7C80CE")

#End Region

#Region " Network Commands "

    ''' <summary>
    ''' Each network identifier is an independent value. Adding a new network command means adding a
    ''' field with its own literal, not deriving one from these.
    ''' </summary>
    Public ReadOnly ComputerIPConfigCommandGuid As Guid = New Guid("10802E9F-41B5-4C5A-9A1E-E1775CDD3B75")
    Public ReadOnly ComputerIPRenewCommandGuid As Guid = New Guid("91da9d08-b06f-4e04-9054-d6bbdeebe305")
    Public ReadOnly ComputerMapNetworkDriveCommandGuid As Guid = New Guid("86c7aa3c-ef82-4051-8374-7e7d6e25c598")
    Public ReadOnly ComputerQuickPingCommandCommandGuid As Guid = New Guid("ec5da5ce-e2cb-4462-8848-05e578d3769b")
    Public ReadOnly ComputerResolveHostnameCommandGuid As Guid = New Guid("7e71b2a0-222a-4887-a7a5-13cb46fe4a33")
    Public ReadOnly ComputerScanForHostsCommandGuid As Guid = New Guid("a54e355f-80ae-4c24-93a0-405a745b3a44")
    Public ReadOnly ComputerPortScanCommandGuid As Guid = New Guid("553f84d6-f048-4954-95ae-d1c1e516f4b2")
    Public ReadOnly ComputerStartSnifferCommandGuid As Guid = New Guid("2FC0B051-EB47-441B-BDE7-851A1EE89F44")
    Public ReadOnly ComputerWakeOnLANPacketCommandGuid As Guid = New Guid("DB3703AC-C4DA-4241-8AAC-1CD0B6177779")

#End Region

#Region " Power Commands "

    ''' <summary>
    ''' The three reboot variants and the plain reboot have four distinct Guids, so code that treats
    ''' every reboot alike has to test each of the four fields.
    ''' </summary>
    Public ReadOnly ComputerHibernateCommandGuid As Guid = New Guid("5967E94F-78CB-4F0C-83D1-469B955E5462")
    Public ReadOnly ComputerLogoffCommandGuid As Guid = New Guid("B401A654-C7C7-4802-A9F2-21CF19DD8101")
    Public ReadOnly ComputerRebootCommandGuid As Guid = New Guid("847F5395-2440-4B25-9B20-10E8ABB1DC0A")
    Public ReadOnly ComputerRebootToSafemodeCommandGuid As Guid = New Guid("AD47B303-E22A-4CC8-8D3F-4CC5A1EE1A30")
    Public ReadOnly ComputerRebootToSafemodeCommandPromptCommandGuid As Guid = New Guid("79603853-934A-476E-9318-79DF458E4889")
    Public ReadOnly ComputerRebootToLastKnownGoodCommandGuid As Guid = New Guid("A883E9EE-16AD-4993-8101-A0EBA58F0789")
    Public ReadOnly ComputerSuspendCommandGuid As Guid = New Guid("B4C47701-370C-4A83-B196-3B0AD3DB0B97")
    Public ReadOnly ComputerShutdownCommandGuid As Guid = New Guid("FC9271E1-3E83-47D4-BB80-5F6EEB9933AB")

#End Region

#Region " Remote Agent Commands "

#Region " Maintenance "

    ''' <summary>
    ''' The region name Maintenance appears twice, here and under the probe identifiers. Region
    ''' names need not be unique and do not qualify the fields, so the names of the fields
    ''' themselves must stay distinct across the whole module.
    ''' </summary>
    Public ReadOnly ComputerForceRemoteAgentUpdateCommandGuid As Guid = New Guid("4FE25B7E-0A80-464B-B7F8-280745B8BE47")
    Public ReadOnly ComputerSendRemoteAgentErrorLogCommandGuid As Guid = New Guid("20BD9AE6-356A-43CA-AACB-60FF59D06DE1")
    Public ReadOnly ComputerUninstallRemoteAgentCommandGuid As Guid = New Guid("d6f612d2-782a-41de-ae3c-720d40eab5fa")
    Public ReadOnly ComputerRestartRemoteAgentCommandGuid As Guid = New Guid("B7B7170E-6F59-4534-9336-816CA916F971")

#End Region

    ''' <summary>
    ''' These two sit in the Remote Agent region but outside its Maintenance block. That placement
    ''' is editorial only.
    ''' </summary>
    Public ReadOnly ComputerUpdatePluginsCommandGuid As Guid = New Guid("BB77DA06-5727-412A-BDA7-55307A0781D0")
    Public ReadOnly ComputerTracingCommandGuid As Guid = New Guid("FB456BE6-FAE5-48ED-8221-A6A8D1E31EEE")

#End Region

#Region " Probe Commands "

    ''' <summary>
    ''' Probe-level identifiers start here. The Probe prefix is the only thing that sets them apart
    ''' from the computer fields above, since all of them share one flat module scope.
    ''' </summary>
    Public ReadOnly ProbeFasTalkCommandGuid As Guid = New Guid("8E6CC173-3FD3-4236-BE99-3F6A85573227")
    Public ReadOnly ProbeRunDeviceDetectionCommandGuid As Guid = New Guid("e201ff79-4170-4390-948b-d1ed4747e2bf")
    Public ReadOnly ProbeDisableCollectionCommandGuid As Guid = New Guid("49a3673d-7def-4a8b-89bd-a6b214410000")
    Public ReadOnly ProbeEnableCollectionCommandGuid As Guid = New Guid("8FD9501B-8FBE-44C6-8129-63159EFE5B9D")
    Public ReadOnly ProbeTracingCommandGuid As Guid = New Guid("41BC5F3F-4C98-4157-B0EC-13DB55C2BB5C")

#Region " Maintenance "

    Public ReadOnly ProbePurgeDevicesCommandGuid As Guid = New Guid("14690EA5-8FA5-4849-8BEC-A52E5DF7E4B6")
    Public ReadOnly ProbePushRemoteAgentToPcCommandGuid As Guid = New Guid("451FC87E-02B6-486D-9600-7A75055F6DB8")
    Public ReadOnly ProbeRefreshConfigurationCommandGuid As Guid = New Guid("FA245E92-2475-4897-9907-0CF482B17409")
    Public ReadOnly ProbeRefreshPushInstallerCommandGuid As Guid = New Guid("bb04a03a-c65c-4484-9d62-240c820f3f1d")

#End Region

    Public ReadOnly ProbeStartNetworkScanCommandGuid As Guid = New Guid("B34BCA9B-38D3-4010-9CDA-439AB770A10B")
    Public ReadOnly ProbeTraceDumpCommandGuid As Guid = New Guid("79CEA2B8-161D-4C8E-A6F0-546AA349B512")

#Region " Diagnostics "

    Public ReadOnly ShowLoggedInUsersCommandGuid As Guid = New Guid("039E3CDC-2062-4774-8002-8E7794A2226C")

#End Region

#End Region

#Region " Contact Commands "

    ''' <summary>
    ''' Contact identifiers repeat the add, delete and open verbs that several other object kinds
    ''' below also have. Each object kind gets its own Guids rather than sharing one value per verb.
    ''' </summary>
    Public ReadOnly ContactAddCommandGuid As Guid = New Guid("7017B8EE-FD49-41A1-BB72-0C8C8A8C7798")
    Public ReadOnly ContactDeleteCommandGuid As Guid = New Guid("73D08B98-7076-4161-9C4C-CF4DB84E4D58")
    Public ReadOnly ContactOpenCommandGuid As Guid = New Guid("ACDCE7FC-7AB1-4E78-8BF0-C6D86A8DA246")

#End Region

#Region " Data Cache Commands "

    Public ReadOnly FullReloadSystemCacheCommandGuid As Guid = New Guid("52525252-5252-5252-5252-525252525252")

#End Region

#Region " Script Commands "

    Public ReadOnly RunScriptCommandGuid As Guid = New Guid("5654D3F1-73B3-495F-9C7B-3CB8773A8D3E")

#End Region

#Region " Script File Commands "

    ''' <summary>
    ''' Script file identifiers are separate from RunScriptCommandGuid above, so running a script
    ''' and managing its file are matched by different values.
    ''' </summary>
    Public ReadOnly CreateScriptCommandGuid As Guid = New Guid("83f07f37-4dba-4e6a-8a76-41f330100a05")
    Public ReadOnly OpenScriptCommandGuid As Guid = New Guid("a424db16-1bad-4b91-ae29-1d8a658a6597")
    Public ReadOnly DeleteScriptCommandGuid As Guid = New Guid("fb759112-b0c4-4f73-aeb2-10a469db26f6")
    Public ReadOnly DuplicateScriptCommandGuid As Guid = New Guid("d459578e-a04a-48fe-a1dc-d91441f623ac")

#End Region

#Region " Dataview Commands "

    Public ReadOnly OpenDataviewCommandGuid As Guid = New Guid("c8ef3761-a299-4722-b4cc-e23f8b601e49")
    Public ReadOnly DeleteDataviewCommandGuid As Guid = New Guid("8af2e809-416e-47f8-96ea-525f6d0d9dbc")

#End Region

#Region " Alert Commands "

    Public ReadOnly OpenAlertsCommandGuid As Guid = New Guid("06e08c12-fafc-4157-a93c-547fb2950d4f")

#End Region

#Region " Wizard Commands "

    ''' <summary>
    ''' Five distinct values cover the monitor views, the monitor kinds, the wizard and custom
    ''' monitors, even though the region is named after wizards.
    ''' </summary>
    Public ReadOnly OpenMonitorsCommandGuid As Guid = New Guid("e4cf1030-0977-4e37-bef9-b27ecf236b32")
    Public ReadOnly OpenDatabaseMonitorCommandGuid As Guid = New Guid("528cb300-9e11-4cd7-b0a1-320cca2d528b")
    Public ReadOnly OpenRemoteMonitorCommandGuid As Guid = New Guid("0f72ccbd-6142-4214-9678-cfb9ad821114")
    Public ReadOnly OpenMonitorWizardCommandGuid As Guid = New Guid("068329ff-bd50-41a2-8b02-ced131c1ce31")
    Public ReadOnly AddCustomMonitorCommandGuid As Guid = New Guid("2d684c26-ddae-4e8e-8f87-6ab39aa4ca17")

#End Region

#Region " History Commands "

    Public ReadOnly OpenHistoryCommandGuid As Guid = New Guid("75885857-5f55-4d9d-8b5d-6ba3d08636d8")

#End Region

#Region " Maintenance Commands "

    ''' <summary>
    ''' Setting and clearing maintenance mode are two separate identifiers, so a handler that deals
    ''' with both states has to recognize both values.
    ''' </summary>
    Public ReadOnly SetMaintenanceModeCommandGuid As Guid = New Guid("3710509d-f534-45e4-994a-aa91b4f0d086")
    Public ReadOnly ClearMaintenanceModeCommandGuid As Guid = New Guid("9C1A1DA0-8CC9-45EE-9392-DF5A6E05A91F")

#End Region

#Region " Miscellaneous Commands "

    Public ReadOnly BuyNowCommandGuid As Guid = New Guid("9C5CEB25-BC5D-49B0-9BFD-38BFBA024572")
    Public ReadOnly CreateNewTicketCommandGuid As Guid = New Guid("b492b42b-3909-4424-8e99-663af590d08a")

#End Region

#Region " Network Device Commands "

    Public ReadOnly DeleteNetworkDeviceCommandGuid As Guid = New Guid("bd8348fa-1116-4b41-8226-0614755c7abc")
    Public ReadOnly IgnoreNetworkDeviceCommandGuid As Guid = New Guid("2e715873-4b02-466e-9389-ddfd43bc883b")
    Public ReadOnly OpenNetworkDeviceCommandGuid As Guid = New Guid("eab8413a-6c01-4a38-b3f8-4f8c34187be8")

#End Region

#Region " Send File Commands "

    ''' <summary>
    ''' These five use the As New shorthand and drop the CommandGuid suffix. They still declare the
    ''' same kind of Public ReadOnly Guid field as the rest of the module.
    ''' </summary>
    Public ReadOnly SendToGroup As New Guid("1262E53E-048D-40F0-B82B-862E2D86221F")
    Public ReadOnly SendToClient As New Guid("08D0652B-F1E4-47A3-A76A-9BC78910B764")
    Public ReadOnly SendToLocation As New Guid("79A490CE-80E2-497A-99C1-6A37AEF28B3E")
    Public ReadOnly SendToScriptFolder As New Guid("E6710F9A-E5DF-4B1B-B588-15E55171CFC0")
    Public ReadOnly SendToUserFolder As New Guid("1709BCAC-5C59-482E-B794-1D3BE60C9E49")

#End Region

#Region " Group Commands "

    ''' <summary>
    ''' Adding a client to a group and adding a search to a group are separate values, even though
    ''' both add to a group.
    ''' </summary>
    Public ReadOnly AddClientToGroupCommandGuid As Guid = New Guid("b7b06d71-74df-40a8-82f0-8857a94cce35")
    Public ReadOnly AddSearchToGroupCommandGuid As Guid = New Guid("7f593e35-ebc5-4ea3-b3e5-fa2425bf9e7b")
    Public ReadOnly GroupCreateCommandGuid As Guid = New Guid("6b45ae76-ceab-4c9b-a49a-a1244df0682e")
    Public ReadOnly GroupDeleteCommandGuid As Guid = New Guid("6592E831-7562-42B7-B71B-805DCD1C97D9")
    Public ReadOnly GroupOpenCommandGuid As Guid = New Guid("612652CA-A903-49DC-A740-7F1B3DD1C9CF")

#End Region

#Region " Schedule Commands "

    Public ReadOnly SchedulesOpenCommandGuid As Guid = New Guid("10AE35FB-F943-4270-87C2-DDCD6304F569")
    Public ReadOnly SchedulesAddCommandGuid As Guid = New Guid("9D349376-3BB5-4DC8-898A-979049A94C1C")
    Public ReadOnly SchedulesDeleteCommandGuid As Guid = New Guid("A6F4529B-42C6-4941-8587-CDC9919D7457")

#End Region

#Region " Schedulable Action Commands "

    Public ReadOnly TemplatesOpenCommandGuid As Guid = New Guid("D43C31C7-CE7F-46EE-B13B-827660607B5E")

#End Region

#Region " Custom Command Commands "

    ''' <summary>
    ''' Only the first of these three names ends in CommandGuid. The other two are still Guid fields
    ''' and must be referenced by their names exactly as written.
    ''' </summary>
    Public ReadOnly CustomCommandCommandGuid As Guid = New Guid("0B361B30-B241-4792-B304-100C1E7FD25B")
    Public ReadOnly CustomCommandsAddCommand As Guid = New Guid("6B1A9160-6430-4E50-8D0F-C7F476F9CE77")
    Public ReadOnly CustomCommandsDeleteCommand As Guid = New Guid("C036EF9C-FE3E-42D5-B3F2-8D5D334A103B")

#End Region

#Region " Custom Menu Commands "

    Public ReadOnly CustomMenuCommandGuid As Guid = New Guid("AF9B0B73-D8B9-4FDF-BE62-37F1D5A32EFD")

#End Region

#Region " User "

    ''' <summary>
    ''' The user identifiers fall into account actions, per-user views and the permission window.
    ''' The blank lines between those sets have no effect.
    ''' </summary>
    Public ReadOnly CopyUserCommandGuid As Guid = New Guid("08075764-F0D9-4CB8-9627-C7C20C251250")
    Public ReadOnly UserCreateCommandGuid As Guid = New Guid("57659480-F8FD-43B2-A723-6B2CADC8A071")
    Public ReadOnly UserDeleteCommandGuid As Guid = New Guid("CFBCA920-3176-4E53-94F5-D69C0C7DB579")
    Public ReadOnly UserOpenCommandGuid As Guid = New Guid("78DBB48A-531C-4331-8B8C-E92634577AA7")

    Public ReadOnly OpenUserCalendarCommandGuid As Guid = New Guid("F671AA70-ACEC-4D24-8378-F2E780E01DA2")
    Public ReadOnly OpenUserTicketsCommandGuid As Guid = New Guid("07e1e1ff-2cfb-4bbc-a83f-0bdfcca2c4c4")
    Public ReadOnly OpenUserTimesheetCommandGuid As Guid = New Guid("f359fddb-5e94-4880-9dfa-a6c3360a3780")

    Public ReadOnly OpenUserPermissionWindowCommandGuid As Guid = New Guid("E99B854A-F8A5-4F94-A9E8-B56E1D098601")

#End Region

#Region " Folder "

    ''' <summary>
    ''' These cover both user folders and script folders. The rename and delete script-folder values
    ''' are unrelated to the script file identifiers above.
    ''' </summary>
    Public ReadOnly UserFolderCreateCommandGuid As Guid = New Guid("E63E942C-27EB-4260-A195-D0DE75770CB1")
    Public ReadOnly UserFolderDeleteCommandGuid As Guid = New Guid("2591c041-4ab1-4879-9c89-25a0a255c25e")
    Public ReadOnly RenameScriptFolderCommandGuid As Guid = New Guid("5952E17C-F0BA-7839-17C3-7F63D0BF17CE")
    Public ReadOnly DeleteScriptFolderCommandGuid As Guid = New Guid("DCE59127-EB5A-4AC1-A86B-B9A5F602BA1A")

#End Region

#Region " Search "

    Public ReadOnly CreateSearchCommandGuid As Guid = New Guid("e2db2a40-219e-41f8-b86a-4f0b02cda9d4")
    Public ReadOnly DeleteSearchFolderCommandGuid As Guid = New Guid("3db581b4-b188-4f4d-98f1-2b8fa5f496c8")
    Public ReadOnly DeleteSearchCommandGuid As Guid = New Guid("21f00825-51c5-44a9-8c4b-958e8ee47859")
    Public ReadOnly MoveSearchCommandGuid As Guid = New Guid("FB21A879-B285-4A5F-BDEA-15AD5E54C482")
    Public ReadOnly OpenSearchWindowCommandGuid As Guid = New Guid("AA57D68F-70BE-48A5-806B-5783A45CC9AE")
    Public ReadOnly RenameSearchCommandGuid As Guid = New Guid("B5F8536D-744F-4F7D-A3F4-E629B9E11A74")

#End Region

#Region " Tunnel "

    ''' <summary>
    ''' Tunnel logging has three separate values: disable, enable and enable verbose. Each level is
    ''' chosen by its own Guid, and no single identifier carries a level.
    ''' </summary>
    Public ReadOnly CloseTunnelCommandGuid As Guid = New Guid("10357582-2466-4c5b-b0bd-980359ff6986")
    Public ReadOnly CopyTunnelStatusCommandGuid As Guid = New Guid("162e49f2-9348-4027-8597-867783e5d67b")
    Public ReadOnly DisableConnectionTestCommandGuid As Guid = New Guid("4581b198-9fea-4d3b-a67e-70373b2d3008")
    Public ReadOnly ShowRealTimePingCommandGuid As Guid = New Guid("8D2C8491-7492-4C04-AA7E-BABF8720F850")
    Public ReadOnly ShowTunnelStatusCommandGuid As Guid = New Guid("2DF27D16-85D9-44E6-A30C-58FB660CB04F")
    Public ReadOnly StartBandwidthTestCommandGuid As Guid = New Guid("1C792F11-EF9D-4634-9D81-45FC40426EE1")
    Public ReadOnly PingRequestCommandGuid As Guid = New Guid("8690918A-C865-444E-929C-F1F670485DA9")
    Public ReadOnly DisableTunnelLoggingCommandGuid As Guid = New Guid("00A39488-7D4F-41FA-A888-9FEA6B624FEE")
    Public ReadOnly EnableTunnelLoggingCommandGuid As Guid = New Guid("BFAA6DA6-5CEF-4D3E-8004-A297989C2B6A")
    Public ReadOnly EnableVerboseTunnelLoggingCommandGuid As Guid = New Guid("372BAAD7-3C4E-4CCE-A8E2-EF6D3ADF3602")

#End Region

#Region " Patch Commands "

    ''' <summary>
    ''' These two sit in the Patch Commands region, and that placement does not change how they are
    ''' declared or reached.
    ''' </summary>
    Public ReadOnly AppDeployWizardCommandGuid As Guid = New Guid("BDD5E02C-0A5A-4CA8-8D3A-3D2729C249E9")
    Public ReadOnly RunRedirectorCommandGuid As Guid = New Guid("174088CE-E1E0-4E87-B0B5-EE5BFFB5A61E")

#End Region

#Region " Help "

    Public ReadOnly OpenHelpCommandGuid As Guid = New Guid("3E331C04-C054-4B0B-B312-C7B2614B6C28")

#End Region

#End Region

#Region " System Categories "

    ''' <summary>
    ''' These nine category identifiers are a different set from the three ClientContextMenu
    ''' category fields near the top. Code that matches categories has to compare against the set
    ''' that fits its context.
    ''' </summary>
    Public ReadOnly FavoritesCategoryGuid As Guid = New Guid("85982C3B-9ACD-4DEC-B575-7C6E6DF1F288")
    Public ReadOnly BrowseCategoryGuid As Guid = New Guid("D2541239-B76F-466E-802D-699E1CE4161F")
    Public ReadOnly AutomationCategoryGuid As Guid = New Guid("3B67B40E-C018-4E73-94BD-298523B18C18")
    Public ReadOnly ToolsCategoryGuid As Guid = New Guid("5A60C0A6-F361-4DCF-B122-23092B26FFA6")
    Public ReadOnly ServiceDeskCategoryGuid As Guid = New Guid("AFEC7747-CF81-47CA-BC41-133F6D7C7AB7")
    Public ReadOnly PluginsCategoryGuid As Guid = New Guid("0746E731-9723-457B-9A63-192474459CC2")
    Public ReadOnly LegacyCategoryGuid As Guid = New Guid("cff2da00-f284-4e2f-9819-12d29462e99c")
    Public ReadOnly HelpCategoryGuid As Guid = New Guid("D29C3A92-4FC1-460C-9F4B-DC1A33C8236D")
    Public ReadOnly SystemCategoryGuid As Guid = New Guid("A6BD2EAE-57D0-4D95-B59F-E3326A3B94C9")

#End Region

#Region " GridControl Guids "

    ''' <summary>
    ''' Thirteen grid-control identifiers, one per named grid. Like the other fields, they are fixed
    ''' once the module is initialized.
    ''' </summary>
    Public ReadOnly AgentTemplateGridControlGuid As Guid = New Guid("199ACE1F-F0E8-43BE-A4A3-E044E3D228F9")
    Public ReadOnly ComputerGridControlGuid As Guid = New Guid("C7992CF0-D929-42A2-94A9-5C8958AA9B2D")
    Public ReadOnly ContactGridControlGuid As Guid = New Guid("2372AD61-2246-4CFC-AB0C-8591F1AB17D7")
    Public ReadOnly CustomCommandGridControlGuid As Guid = New Guid("B0AD8166-CF65-4B5C-BCB4-5C18B92CB648")
    Public ReadOnly DataviewsGridControlGuid As Guid = New Guid("8393BF90-D649-44ED-840B-67F47F652C44")
    Public ReadOnly HeadsUpDisplayGridControlGuid As Guid = New Guid("10DB284D-63C7-4EE9-9921-CF786930EA85")
    Public ReadOnly NetworkDeviceGridControlGuid As Guid = New Guid("CF744D41-BCCF-48B7-AE64-932DB032C3C6")
    Public ReadOnly RetiredAssetGridControlGuid As Guid = New Guid("ADA9CE72-C7BA-4448-9ADD-D5545BBCDB7D")
    Public ReadOnly ScheduleGridControlGuid As Guid = New Guid("965ED54D-AFBB-4B00-9DD2-5C70EFCDE356")
    Public ReadOnly ScriptGridControlGuid As Guid = New Guid("F9A65B62-102D-457E-8B4D-24DC7579B840")
    Public ReadOnly SystemContactGridControlGuid As Guid = New Guid("4D34D9DB-B246-454C-A090-3E4B01766AAB")
    Public ReadOnly UserGridControlGuid As Guid = New Guid("573A93EE-7D8C-4171-A4C6-14FC582D47C2")
    Public ReadOnly SearchGridControlGuid As Guid = New Guid("E8C65580-5D30-4B8C-AF5C-DB8C08D6FD49")

#End Region

#End Region

#Region " Enums "

#Region " Data Tiles "

    ''' <summary>
    ''' Enumerates the categories data tiles fall into.
    ''' </summary>
    Public Enum DataTileCategory
        ''' <summary>
        ''' None is 0, so an uninitialized DataTileCategory reads as None rather than as a real
        ''' category.
        ''' </summary>
        None = 0
        Automation = 1
        Device = 2
    End Enum

    ''' <summary>
    ''' Enumerates a data tile's size state.
    ''' </summary>
    Public Enum DataTileState
        ''' <summary>
        ''' Minimized is 0, so a DataTileState field that was never assigned reads as Minimized, not
        ''' Normal. The values rise with size, so for example Maximized &gt; Normal evaluates to
        ''' True.
        ''' </summary>
        Minimized = 0
        Normal = 1
        Maximized = 2
    End Enum

    ''' <summary>
    ''' Enumerates the types of data tiles.
    ''' </summary>
    Public Enum DataTileType
        ''' <summary>
        ''' System is 0 and is the default, so an unassigned DataTileType reads as System and Plugin
        ''' must be set explicitly.
        ''' </summary>
        System = 0
        Plugin = 1
    End Enum

#End Region

#Region " Custom Command Infrastructure "

    ''' <summary>
    ''' Values run from 1 to 25 for the built-in tiles and jump to 100 and 101 for the two plugin
    ''' kinds. No member has the value 0, so the enum default is not a named tile and has no entry
    ''' in either lookup table. DataTileEnumToGuidDict currently has one entry per member, and every
    ''' member added here needs a matching entry there.
    ''' </summary>
    Public Enum ComputerScreenDataTile
        ''' <summary>
        ''' Each DisplayText attribute carries a label that is separate from the member name; for
        ''' example, EffectivePolicy carries Effective Policy. Renaming a member does not change its
        ''' label, and changing a label does not change the member.
        ''' </summary>
        <DisplayText("Agent Status")> AgentStatus = 1
        <DisplayText("Alerts")> Alerts = 2
        <DisplayText("Antivirus")> AntiVirus = 3
        <DisplayText("Backup")> Backup = 4
        <DisplayText("Commands")> Commands = 5
        <DisplayText("Effective Policy")> EffectivePolicy = 6
        <DisplayText("Extra Data Fields")> ExtraDataFields = 7
        <DisplayText("Hard Drives")> HardDrives = 8
        <DisplayText("Hardware")> Hardware = 9
        <DisplayText("Logs")> Logs = 10
        <DisplayText("Monitors")> Monitors = 11
        <DisplayText("Network")> Network = 12
        <DisplayText("Network Probe")> NetworkProbe = 13
        <DisplayText("Patching")> Patching = 14
        <DisplayText("Processes")> Processes = 15
        <DisplayText("Remote Backup")> RemoteBackup = 16
        <DisplayText("Roles")> Roles = 17
        <DisplayText("Scripts")> Scripts = 18
        <DisplayText("Self Collection")> SelfCollection = 19
        <DisplayText("Services")> Services = 20
        <DisplayText("Software")> Software = 21
        <DisplayText("Startup")> Startup = 22
        <DisplayText("Storage")> Storage = 23
        <DisplayText("System")> System = 24
        <DisplayText("Tickets")> Tickets = 25
        ''' <summary>
        ''' GenericPlugin is 100 and LegacyPlugin is 101, while the forward dictionary lists them
        ''' the other way round. Dictionary lookups do not depend on insertion order, so either
        ''' order gives the same results.
        ''' </summary>
        <DisplayText("Generic Plugin")> GenericPlugin = 100
        <DisplayText("Legacy Plugin")> LegacyPlugin = 101
    End Enum

#End Region

#Region " Icons "

    ''' <summary>
    ''' Members without an explicit value are numbered from 0 upward in declaration order, so
    ''' Icon_Action_Add is 0 and each later member adds 1. Inserting or removing a member anywhere
    ''' before Icon_Workspace shifts the value of every member after it. That matters to any code
    ''' that stores or compares the numbers rather than the names.
    ''' </summary>
    Public Enum Icons
        Icon_Action_Add
        Icon_Action_Apply
        Icon_Action_Approvals_Approve
        Icon_Action_Approvals_Deny
        Icon_Action_Approvals_Ignore
        Icon_Action_Approvals_Remove
        Icon_Action_Approve
        Icon_Action_Back
        Icon_Action_Blacklist
        Icon_Action_Block
        Icon_Action_Chat
        Icon_Action_Clear_DayTimePatching
        Icon_Action_Close
        Icon_Action_Collapse
        Icon_Action_Comment
        Icon_Action_Create
        Icon_Action_CreateMonitor
        Icon_Action_CreateTicket
        Icon_Action_DatePicker
        Icon_Action_Delete
        Icon_Action_Deny
        Icon_Action_Deselect_All
        Icon_Action_Device_Expand
        Icon_Action_Download
        Icon_Action_Duplicate
        Icon_Action_Edit
        Icon_Action_Edit_AlertTemplate
        Icon_Action_Edit_ReportCategory
        Icon_Action_Edit_Workspace
        Icon_Action_End
        Icon_Action_EndProcess
        Icon_Action_Expand
        Icon_Action_File_Send
        Icon_Action_Forward
        Icon_Action_Ignore
        Icon_Action_InfoPanel_Close
        Icon_Action_Lock
        Icon_Action_Maximize
        Icon_Action_Minimize
        Icon_Action_Move_Down
        Icon_Action_Move_Up
        Icon_Action_Nav_Collapse
        Icon_Action_Nav_Expand
        Icon_Action_New
        Icon_Action_Open_ComputerScreen
        Icon_Action_Pause
        Icon_Action_Reboot
        Icon_Action_Refresh
        Icon_Action_Reset
        Icon_Action_Remove
        Icon_Action_Remove_Approvals
        Icon_Action_Resend_PatchInventory
        Icon_Action_Restart
        Icon_Action_Restore
        Icon_Action_Save
        Icon_Action_Screenshot
        Icon_Action_Search
        Icon_Action_Select_All
        Icon_Action_SendFile
        Icon_Action_Start
        Icon_Action_Stop
        Icon_Action_Ticket_Close
        Icon_Action_Ticket_Create
        Icon_Action_Ticket_Open
        Icon_Action_Ticket_Stall
        Icon_Action_Tree_Collapse
        Icon_Action_Tree_Expand
        Icon_Action_Uninstall
        Icon_Action_Unlock
        Icon_Action_Upload
        Icon_Action_Wake
        Icon_Action_WhiteList
        ''' <summary>
        ''' By the same counting, Icon_ComputerScreen is 72, and the tile icons that follow run from
        ''' 73 to 96. No numeric link to the ComputerScreenDataTile values exists, so converting
        ''' between the two enums by casting would pair the wrong members.
        ''' </summary>
        Icon_ComputerScreen
        Icon_ComputerScreen_Tile_AgentStatus
        Icon_ComputerScreen_Tile_Alerts
        Icon_ComputerScreen_Tile_AntiVirus
        Icon_ComputerScreen_Tile_Commands
        Icon_ComputerScreen_Tile_DetectedRoles
        Icon_ComputerScreen_Tile_EDF
        Icon_ComputerScreen_Tile_EffectivePolicy
        Icon_ComputerScreen_Tile_HardDrive
        Icon_ComputerScreen_Tile_Hardware
        Icon_ComputerScreen_Tile_LegacyPlugin
        Icon_ComputerScreen_Tile_Logs
        Icon_ComputerScreen_Tile_Monitors
        Icon_ComputerScreen_Tile_Network
        Icon_ComputerScreen_Tile_NetworkProbe
        Icon_ComputerScreen_Tile_Patching
        Icon_ComputerScreen_Tile_Processes
        Icon_ComputerScreen_Tile_RemoteBackup
        Icon_ComputerScreen_Tile_Scripts
        Icon_ComputerScreen_Tile_SelfCollection
        Icon_ComputerScreen_Tile_Services
        Icon_ComputerScreen_Tile_Software
        Icon_ComputerScreen_Tile_Startup
        Icon_ComputerScreen_Tile_System
        Icon_ComputerScreen_Tile_Tickets
        Icon_Flag_Agent_Offline
        Icon_Flag_Blocked
        Icon_Flag_Change
        Icon_Flag_DataCollecting
        Icon_Flag_DataCollectionOnly
        Icon_Flag_DayTimePatching
        Icon_Flag_Discussion
        Icon_Flag_Enabled
        Icon_Flag_FasTalk
        Icon_Flag_FasTalk_Connected
        Icon_Flag_Heartbeat
        Icon_Flag_HPiLO
        Icon_Flag_Idle
        Icon_Flag_IntelAMT
        Icon_Flag_IntelvPro
        Icon_Flag_JobRunning
        Icon_Flag_Licensed
        Icon_Flag_LocalUser
        Icon_Flag_Lockdown
        Icon_Flag_Maintenance
        Icon_Flag_Master
        Icon_Flag_NetworkProbe
        Icon_Flag_NoPatchInventory
        Icon_Flag_OutOfDateWUA
        Icon_Flag_Overridden
        Icon_Flag_MissingBaselinePatches
        Icon_Flag_MissingCredentials
        Icon_Flag_Password_NeverExpires
        Icon_Flag_PatchJobFailed
        Icon_Flag_PendingReboot
        Icon_Flag_RebootRequired
        Icon_Flag_Resolution
        Icon_Flag_TimeEntry
        Icon_Flag_Tunnels
        Icon_Flag_VirtualMachine
        Icon_Flag_VirtualMachine_Host
        Icon_Flag_WSUS
        Icon_Logo_ScreenConnect
        Icon_ManagementPack_CoreServices
        Icon_ManagementPack_Database
        Icon_ManagementPack_Messaging
        Icon_ManagementPack_NetworkPort
        Icon_ManagementPack_WebProxy
        Icon_Misc_Key
        Icon_Misc_Volume
        Icon_Object_Client
        Icon_Object_Avatar_Default
        Icon_Object_Command
        Icon_Object_DownArrow_NoArm
        Icon_Object_Group
        Icon_Object_Redirector
        Icon_Object_Redirector_Connected
        Icon_Object_Script
        Icon_Object_Template
        Icon_Object_UpArrow_NoArm
        Icon_Status_Blacklisted
        Icon_Status_Credentials_Invalid
        Icon_Status_Credentials_Valid
        Icon_Status_DataCollecting
        Icon_Status_Disabled
        Icon_Status_Enabled
        Icon_Status_Failed
        Icon_Status_Installing
        Icon_Status_Locked
        Icon_Status_Software_Missing
        Icon_Status_Stateless
        Icon_Status_Success
        Icon_Status_Unclassified
        Icon_Status_Unlocked
        Icon_Status_Warning
        Icon_Status_Whitelisted
        Icon_Application_Approvals
        Icon_Application_Automation
        Icon_Application_Configuration
        Icon_Application_Dashboard
        Icon_Application_Device
        Icon_Application_Information
        Icon_Application_MyTickets
        Icon_Application_Notification
        Icon_Application_Patching
        Icon_Application_Plugin
        Icon_Application_Plugin_Shortcut
        Icon_Application_PopOut
        Icon_Application_QuickTicketing
        Icon_Application_RunningTimers
        Icon_Application_TicketBoard
        Icon_Application_Tools
        Icon_CloudConsole
        Icon_CloudConsole_AdditionalInformation
        Icon_CloudConsole_ExtendedRecovery
        Icon_CloudConsole_NormalService
        Icon_CloudConsole_Investigating
        Icon_CloudConsole_PIRPublished
        Icon_CloudConsole_RestoringService
        Icon_CloudConsole_ServiceDegradation
        Icon_CloudConsole_ServiceInterruption
        Icon_CloudConsole_ServiceRestored
        Icon_Add
        Icon_Alarm_Pause
        Icon_Bell
        Icon_Bin_Add
        Icon_Binoculars
        Icon_Book
        Icon_Chat
        Icon_Checkbox_Checked
        Icon_Checklist
        Icon_Cog
        Icon_Cogs
        Icon_Cogs2
        Icon_Collection_Collapse
        Icon_Collection_Expand
        Icon_CompactDisc
        Icon_Computer
        Icon_Computer_Expand
        Icon_Computer_Settings
        Icon_Computer_Wireless
        Icon_CrossHair
        Icon_Delete
        Icon_Delete2
        Icon_File_Code
        Icon_File_Image
        Icon_File_Text
        Icon_Goo
        Icon_Ignore
        Icon_Info
        Icon_Keyboard
        Icon_Location_Person
        Icon_Lock
        Icon_Loop
        Icon_Loop2
        Icon_MagicWand
        Icon_Network
        Icon_NetworkDrive
        Icon_Object_Collapse
        Icon_Object_Expand
        Icon_Play
        Icon_Power_Restart
        Icon_Power_Warning
        Icon_PowerCable_Connection
        Icon_Printer
        Icon_Pulse
        Icon_Puzzle_Piece
        Icon_Puzzle_Pieces
        Icon_Puzzle_Refresh
        Icon_RadioWaves
        Icon_Refresh
        Icon_Repeat
        Icon_Ring
        Icon_Satellite_Communication
        Icon_Server_Inspect
        Icon_Shield
        Icon_Shield_Infected
        Icon_Stop
        Icon_Target
        Icon_Ticket
        Icon_Tools
        Icon_Unlock
        Icon_VirtualMachine
        Logo_ScreenConnect
        Logo_HewlettPackard
        Logo_VPro
        ''' <summary>
        ''' From here to the end of the implicit run, the members are not in alphabetical order,
        ''' unlike most of the list above. This member is 258. Appending new members at the end of
        ''' the run, rather than inserting them, leaves every earlier value unchanged.
        ''' </summary>
        Icon_Application_Menu_Tools
        Icon_Application_Reports
        Icon_Logo_StorageCraft
        Icon_Logo_StorageCraft_Full
        Icon_Status_Aborted
        Icon_Status_Unknown
        Icon_Application_Admin
        Icon_Application_Browser
        Icon_Application_Favorites
        Icon_Application_Legacy
        Icon_Application_ServiceDesk
        Icon_Application_System
        Icon_Action_AddNew
        Icon_Action_Select
        Icon_Logo_CW_Connect
        Icon_Application_Help
        Icon_Misc_Checkmark
        Icon_Action_Sort_Ascending
        Icon_Action_Sort_Descending
        Icon_Action_Graph_Toggle
        Icon_Object_BlackBox
        Icon_Object_Bridge
        Icon_Object_CameraScanner
        Icon_Object_Computer
        Icon_Object_DellDRAC
        Icon_Object_ESX
        Icon_Object_Firewall
        Icon_Object_HomeAutomation
        Icon_Object_HPiLO
        Icon_Object_Internet
        Icon_Object_MultiMediaDevice
        Icon_Object_NASDisk
        Icon_Object_NetworkDevice
        Icon_Object_NetworkSwitch
        Icon_Object_Printer
        Icon_Object_ProgrammableLogicController
        Icon_Object_Router
        Icon_Object_Terminal
        Icon_Object_UPS
        Icon_Object_VMWareESXHost
        Icon_Object_VoIPDevice
        Icon_Object_WiFiAccessPoint
        Icon_Misc_Orientation
        Icon_Flag_Manual
        Icon_Flag_Autojoin
        Icon_Flag_Restricted
        Icon_Application_Credentials
        Icon_Status_UpgradesAvailable
        Icon_Action_Approvals_Approve_New
        Icon_Action_Approvals_Deny_New
        Icon_Action_Approvals_Ignore_New
        Icon_Action_Approvals_NotSet_New
        Icon_Action_Approvals_Remove_New
        ''' <summary>
        ''' Icon_Workspace and the twelve members after it have explicit values from 10000 to 10012,
        ''' so they do not move when members are added above them. The implicit run ends with
        ''' Icon_Action_Approvals_Remove_New at 310, which leaves an unused gap below 10000.
        ''' </summary>
        Icon_Workspace = 10000
        Icon_Workspace_Cloud = 10001
        Icon_Workspace_Disk = 10002
        Icon_Workspace_Firewall = 10003
        Icon_Workspace_HardDrive = 10004
        Icon_Workspace_Key = 10005
        Icon_Workspace_Lighting = 10006
        Icon_Workspace_Mouse = 10007
        Icon_Workspace_Network = 10008
        Icon_Workspace_Officer = 10009
        Icon_Workspace_PS2Port = 10010
        Icon_Workspace_Shield = 10011
        Icon_Workspace_USB = 10012
    End Enum

#End Region

#End Region

#Region " Defaults "

    ''' <summary>
    ''' Shown in place of a missing value. The grid variant on the next line has a space between the
    ''' dashes, so the two strings are not equal, and text compared against one will not match the
    ''' other.
    ''' </summary>
    Public Const DefaultDisplayString As String = "--"
    Public Const DefaultDisplayStringForGrids As String = "- -"

#End Region

#Region " Display Constants "

    ''' <summary>
    ''' Declared As Double so it can be used directly where a fractional size is expected, with no
    ''' conversion from Integer.
    ''' </summary>
    Public Const UIConstant_ContextMenuMinWidth As Double = 162
    ''' <summary>
    ''' A fraction rather than an absolute size, so it scales with whatever height it is applied to:
    ''' 0.75 of 800 is 600, and 0.75 of 1200 is 900.
    ''' </summary>
    Public Const UIConstant_ContextMenuMaxHeightRatio As Double = 0.75

#End Region

End Module

#End Region

End Namespace
