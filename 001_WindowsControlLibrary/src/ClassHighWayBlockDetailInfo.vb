''' <summary>
''' Holds one highway block record as read from the detail service's JSON, adding text, road, stake,
''' coordinate, time and unit fields to the inherited block id, center coordinate and start time.
''' Instances are built by Newtonsoft.Json deserialization, which fills each property from the JSON
''' key of the same name. This happens both when the manager merges detail responses and when it
''' reloads the latest stored JSON from the database. Setting id also writes the inherited block_id,
''' so a record deserialized with only an id key still carries the block_id the manager chains its
''' requests on. The inherited start_time setter parses its text, so a null or unparsable start_time
''' makes deserialization of the whole list throw.
''' </summary>
Public Class ClassHighWayBlockDetailInfo
    Inherits ClassHighWayBlockInfo
    Private descriptionValue As String
    Property description() As String
        Get
            Return Me.descriptionValue
        End Get
        Set(ByVal value As String)
            Me.descriptionValue = value
        End Set
    End Property

    Private section_uuidValue As String
    Property section_uuid() As String
        Get
            Return Me.section_uuidValue
        End Get
        Set(ByVal value As String)
            Me.section_uuidValue = value
        End Set
    End Property

    Private block_reasonValue As String
    Property block_reason() As String
        Get
            Return Me.block_reasonValue
        End Get
        Set(ByVal value As String)
            Me.block_reasonValue = value
        End Set
    End Property

    Private road_codeValue As String
    Property road_code() As String
        Get
            Return Me.road_codeValue
        End Get
        Set(ByVal value As String)
            Me.road_codeValue = value
        End Set
    End Property

    Private road_nameValue As String
    Property road_name() As String
        Get
            Return Me.road_nameValue
        End Get
        Set(ByVal value As String)
            Me.road_nameValue = value
        End Set
    End Property

    Private start_stakeValue As String
    Property start_stake() As String
        Get
            Return Me.start_stakeValue
        End Get
        Set(ByVal value As String)
            Me.start_stakeValue = value
        End Set
    End Property

    Private end_stakeValue As String
    Property end_stake() As String
        Get
            Return Me.end_stakeValue
        End Get
        Set(ByVal value As String)
            Me.end_stakeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as raw text; only the inherited center_coord is split into lng and lat, while coords,
    ''' start_coord and end_coord are never parsed here.
    ''' </summary>
    Private coordsValue As String
    Property coords() As String
        Get
            Return Me.coordsValue
        End Get
        Set(ByVal value As String)
            Me.coordsValue = value
        End Set
    End Property

    Private start_coordValue As String
    Property start_coord() As String
        Get
            Return Me.start_coordValue
        End Get
        Set(ByVal value As String)
            Me.start_coordValue = value
        End Set
    End Property

    Private end_coordValue As String
    Property end_coord() As String
        Get
            Return Me.end_coordValue
        End Get
        Set(ByVal value As String)
            Me.end_coordValue = value
        End Set
    End Property

    ''' <summary>
    ''' Numeric, unlike the neighbouring text fields, so it stays 0 when the JSON omits the key;
    ''' nothing in these classes interprets its values.
    ''' </summary>
    Private block_wayValue As Integer
    Property block_way() As Integer
        Get
            Return Me.block_wayValue
        End Get
        Set(ByVal value As Integer)
            Me.block_wayValue = value
        End Set
    End Property

    Private block_way_typeValue As Integer
    Property block_way_type() As Integer
        Get
            Return Me.block_way_typeValue
        End Get
        Set(ByVal value As Integer)
            Me.block_way_typeValue = value
        End Set
    End Property

    Private block_typeValue As String
    Property block_type() As String
        Get
            Return Me.block_typeValue
        End Get
        Set(ByVal value As String)
            Me.block_typeValue = value
        End Set
    End Property

    Private unit_nameValue As String
    Property unit_name() As String
        Get
            Return Me.unit_nameValue
        End Get
        Set(ByVal value As String)
            Me.unit_nameValue = value
        End Set
    End Property

    Private province_idValue As String
    Property province_id() As String
        Get
            Return Me.province_idValue
        End Get
        Set(ByVal value As String)
            Me.province_idValue = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as one string exactly as received; nothing in these classes splits it into items.
    ''' </summary>
    Private nei_disd_listValue As String
    Property nei_disd_list() As String
        Get
            Return Me.nei_disd_listValue
        End Get
        Set(ByVal value As String)
            Me.nei_disd_listValue = value
        End Set
    End Property

    ''' <summary>
    ''' Like nei_disd_list, a single unsplit string holding whatever the JSON supplied.
    ''' </summary>
    Private photo_path_listValue As String
    Property photo_path_list() As String
        Get
            Return Me.photo_path_listValue
        End Get
        Set(ByVal value As String)
            Me.photo_path_listValue = value
        End Set
    End Property


    ''' <summary>
    ''' Unlike the inherited start_time, these time fields stay raw text and are never parsed, so
    ''' any format is accepted without an exception.
    ''' </summary>
    Private load_timeValue As String
    Property load_time() As String
        Get
            Return Me.load_timeValue
        End Get
        Set(ByVal value As String)
            Me.load_timeValue = value
        End Set
    End Property

    Private estimate_timeValue As String
    Property estimate_time() As String
        Get
            Return Me.estimate_timeValue
        End Get
        Set(ByVal value As String)
            Me.estimate_timeValue = value
        End Set
    End Property

    Private resume_timeValue As String
    Property resume_time() As String
        Get
            Return Me.resume_timeValue
        End Get
        Set(ByVal value As String)
            Me.resume_timeValue = value
        End Set
    End Property


    ''' <summary>
    ''' Numeric flag that defaults to 0 when the JSON key is absent; no code in these classes reads
    ''' it.
    ''' </summary>
    Private recover_markValue As Integer
    Property recover_mark() As Integer
        Get
            Return Me.recover_markValue
        End Get
        Set(ByVal value As Integer)
            Me.recover_markValue = value
        End Set
    End Property

    ''' <summary>
    ''' The record's identifier from the detail JSON; its setter keeps the inherited block_id in
    ''' step with it.
    ''' </summary>
    Private idValue As String
    Property id() As String
        Get
            Return Me.idValue
        End Get
        Set(ByVal value As String)
            Me.idValue = value
            ' Mirrors the id into the inherited block_id, which the manager reads when chaining
            ' detail requests; assigning block_id directly afterwards would leave the two
            ' different.
            block_id = value
        End Set
    End Property
End Class
