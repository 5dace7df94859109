''' <summary>
''' Defines a shared catalogue of numeric error codes as module-level constants, so any code in the
''' project can refer to them without a qualifying instance. Two private bases anchor two ranges:
''' one for action and validation errors and one for database processing errors. Each public code is
''' its base plus a small positive offset, so the code alone shows which range it belongs to. Two
''' public base codes expose the bases themselves. Most codes are typed Decimal while the bases are
''' Integer; every value is a whole number inside the Integer range, so comparing across the two
''' types still matches.
''' </summary>
Module modErrorCode

    ''' <summary>
    ''' Base for the first range. The public codes here add offsets from 1 up to 53, for example
    ''' MES_ERROR_OFFSET + 1 = -1062205950.
    ''' </summary>
    Private Const MES_ERROR_OFFSET As Integer = -1062205951
    ''' <summary>
    ''' Base for the second range, exactly 64 above MES_ERROR_OFFSET (-1062205951 + 64 =
    ''' -1062205887). A first-range code at +64 would equal this base, and one at +65 would equal
    ''' DB_CONNECTED_ERR, so first-range offsets must stay at or below +63.
    ''' </summary>
    Private Const DATABASE_OFFSET As Integer = -1062205887


    ''' <summary>
    ''' Written as the same literal as MES_ERROR_OFFSET rather than referring to it. Because it does
    ''' not refer to the private constant, a change to one value must be repeated in the other to
    ''' keep them equal.
    ''' </summary>
    Public Const TERRCODE_ACTION_APP_ERROR As Integer = -1062205951

   ''' <summary>
   ''' Written as the same literal as DATABASE_OFFSET, so it must be edited together with that
   ''' constant. It is distinct from DB_CONNECTED_ERR, which is one higher.
   ''' </summary>
   Public Const DB_CONNECT_ERR As Integer = -1062205887

    '--- PLC ?3151 
    Public Const TERRCODE_ACTION_CF_FREESPACE_ERROR As Decimal = MES_ERROR_OFFSET + 1
    ''' <summary>
    ''' Each code is computed as an Integer sum at compile time and then converted to Decimal; +3
    ''' gives -1062205948. Offsets are not strictly consecutive here (+1 then +3), so scan the whole
    ''' list before choosing a number for a new code.
    ''' </summary>
    Public Const TERRCODE_ACTION_DB_NOT_CONNECT As Decimal = MES_ERROR_OFFSET + 3
    Public Const TERRCODE_ACTION_CF_FILELIST_SIZE_ERROR As Decimal = MES_ERROR_OFFSET + 4
    Public Const TERRCODE_ACTION_CF_FILELIST_RECORD_ERROR As Decimal = MES_ERROR_OFFSET + 5
    Public Const TERRCODE_ACTION_CF_FILELIST_FORMAT_ERROR As Decimal = MES_ERROR_OFFSET + 6
    Public Const TERRCODE_ACTION_SERVERNAME_ERROR As Decimal = MES_ERROR_OFFSET + 7
    Public Const TERRCODE_ACTION_TAG_ENTRY_OVER_ERROR As Decimal = MES_ERROR_OFFSET + 8
    Public Const TERRCODE_ACTION_SYMBOL_ERROR As Decimal = MES_ERROR_OFFSET + 9
    Public Const TERRCODE_ACTION_TAG_NAME_NO_INPUT_ERROR As Decimal = MES_ERROR_OFFSET + 10
    Public Const TERRCODE_ACTION_DATA_SIZE_STRING_ONLY_ERROR As Decimal = MES_ERROR_OFFSET + 11
    Public Const TERRCODE_ACTION_CACHECYCLE_NO_INPUT_ERROR As Decimal = MES_ERROR_OFFSET + 12
    Public Const TERRCODE_ACTION_CACHECYCLE_NO_NUMERIC_ERROR As Decimal = MES_ERROR_OFFSET + 13
    Public Const TERRCODE_ACTION_INPUT_NUMERIC_OUT_RANGE_ERROR As Decimal = MES_ERROR_OFFSET + 14
    Public Const TERRCODE_ACTION_FOLDER_NAME_ERROR As Decimal = MES_ERROR_OFFSET + 15
    ''' <summary>
    ''' Numbering jumps from +15 to +17 at this point.
    ''' </summary>
    Public Const TERRCODE_ACTION_CF_SAMPLE_DELETE_DAY_ERROR As Decimal = MES_ERROR_OFFSET + 17
    Public Const TERRCODE_ACTION_DAY_NO_NUMERIC_ERROR As Decimal = MES_ERROR_OFFSET + 18
    Public Const TERRCODE_ACTION_CF_SAVE_FOLDER_NO_INPUT_ERROR As Decimal = MES_ERROR_OFFSET + 19
    Public Const TERRCODE_ACTION_CF_FOLDERSTRING_ERROR As Decimal = MES_ERROR_OFFSET + 20
    '--- Recipe?3151
    Public Const TERRCODE_ACTION_RECIPE_TABLE_EXISTS_ERROR As Decimal = MES_ERROR_OFFSET + 21
    ''' <summary>
    ''' This group continues the numbering of the block above instead of starting again, so both
    ''' groups share one sequence under MES_ERROR_OFFSET.
    ''' </summary>
    Public Const TERRCODE_ACTION_RECIPE_TABLE_NODATA_ERROR As Decimal = MES_ERROR_OFFSET + 22
    Public Const TERRCODE_ACTION_RECIPE_DATA_FORMAT_ERROR As Decimal = MES_ERROR_OFFSET + 23
    Public Const TERRCODE_ACTION_RECIPE_CSVFILE_EXISTS_ERROR As Decimal = MES_ERROR_OFFSET + 24
    ''' <summary>
    ''' Numbering jumps from +24 to +26 at this point.
    ''' </summary>
    Public Const TERRCODE_ACTION_RECIPE_CONDITIONALNAME_SELECT_ERROR As Decimal = MES_ERROR_OFFSET + 26
    Public Const TERRCODE_ACTION_RECIPE_CHANGEFILE_SELECT_ERROR As Decimal = MES_ERROR_OFFSET + 27
    Public Const TERRCODE_ACTION_RECIPE_DEL_SELECT_ERROR As Decimal = MES_ERROR_OFFSET + 28
    Public Const TERRCODE_ACTION_RECIPE_NODE_SELECT_ERROR As Decimal = MES_ERROR_OFFSET + 29
    Public Const TERRCODE_ACTION_RECIPE_FILENO_FORMAT_ERROR As Decimal = MES_ERROR_OFFSET + 30
    Public Const TERRCODE_ACTION_RECIPE_FILENO_DUPLICATE_ERROR As Decimal = MES_ERROR_OFFSET + 31
    Public Const TERRCODE_ACTION_RECIPE_FILENO_SELECT_ERROR As Decimal = MES_ERROR_OFFSET + 32
    Public Const TERRCODE_ACTION_REQUEST_PARMS_ERROR As Decimal = MES_ERROR_OFFSET + 33
    Public Const TERRCODE_ACTION_INDEX_NO_INPUT_ERROR As Decimal = MES_ERROR_OFFSET + 34
    Public Const TERRCODE_ACTION_TITLE_NO_INPUT_ERROR As Decimal = MES_ERROR_OFFSET + 35
    Public Const TERRCODE_ACTION_PARMS_TRANSFER_ADDRESS_ERROR As Decimal = MES_ERROR_OFFSET + 36
    Public Const TERRCODE_ACTION_CSV_TRANSFER_NODE_NO_INPUT_ERROR As Decimal = MES_ERROR_OFFSET + 37
    Public Const TERRCODE_ACTION_IMAGE_TRANSFER_NODE_NO_INPUT_ERROR As Decimal = MES_ERROR_OFFSET + 38
    Public Const TERRCODE_ACTION_TABLE_NO_INPUT_ERROR As Decimal = MES_ERROR_OFFSET + 39
    Public Const TERRCODE_ACTION_INDEX_DATA_TYPE_ERROR As Decimal = MES_ERROR_OFFSET + 40
    Public Const TERRCODE_ACTION_TITLE_TRANSFER_DATA_TYPE_ERROR As Decimal = MES_ERROR_OFFSET + 41
    Public Const TERRCODE_ACTION_ID_NO_INPUT_ERROR As Decimal = MES_ERROR_OFFSET + 42
    Public Const TERRCODE_ACTION_ID_NO_ENTRY_ERROR As Decimal = MES_ERROR_OFFSET + 43
    Public Const TERRCODE_ACTION_DATA_NUM_ERROR As Decimal = MES_ERROR_OFFSET + 44
    Public Const TERRCODE_ACTION_PARAMS_TRANSFER_DATA_TYPE_ERROR As Decimal = MES_ERROR_OFFSET + 45
    Public Const TERRCODE_ACTION_TABLE_NO_ENTRY_ERROR As Decimal = MES_ERROR_OFFSET + 46
    Public Const TERRCODE_ACTION_ANALOG_TAG_DATATYPE_ERROR As Decimal = MES_ERROR_OFFSET + 47
    Public Const TERRCODE_ACTION_DIGITAL_TAG_DATATYPE_ERROR As Decimal = MES_ERROR_OFFSET + 48
    Public Const TERRCODE_ACTION_STRING_TAG_DATATYPE_ERROR As Decimal = MES_ERROR_OFFSET + 49

    ''' <summary>
    ''' These last codes take +50 to +53. That leaves +54 through +63 as the only offsets below the
    ''' second range, a space of ten values.
    ''' </summary>
    Public Const TERRCODE_ACTION_DEVICE_ACCESS_ERROR As Decimal = MES_ERROR_OFFSET + 50
    Public Const TERRCODE_ACTION_CONTROL_LIMIT_ERROR As Decimal = MES_ERROR_OFFSET + 51
    Public Const TERRCODE_ACTION_INIT_FAILURE_ERROR As Decimal = MES_ERROR_OFFSET + 52

    ''' <summary>
    ''' Highest offset in the first range: MES_ERROR_OFFSET + 53 = -1062205898.
    ''' </summary>
    Public Const TERRCODE_ACTION_PS_VERTION_ERROR As Decimal = MES_ERROR_OFFSET + 53


    ' Database access err
 	Public Const DB_CONNECTED_ERR As Decimal = DATABASE_OFFSET + 1
	''' <summary>
	''' The entry above starts this range at DATABASE_OFFSET + 1 = -1062205886. From there the
	''' offsets run without gaps up to +70.
	''' </summary>
	Public Const DB_PROCESS_FLAG_SET_ERR As Decimal = DATABASE_OFFSET + 2
	Public Const DB_MONTHLY_CHECK_ERR As Decimal = DATABASE_OFFSET + 3
	Public Const DB_MONTHLY_CHANGE_MASTER_ERR As Decimal = DATABASE_OFFSET + 4
	Public Const DB_MONTHLY_GET_PATH_ERR As Decimal = DATABASE_OFFSET + 5
	Public Const DB_MONTHLY_DETACH_ERR As Decimal = DATABASE_OFFSET + 6
	Public Const DB_MONTHLY_COPY_ERR As Decimal = DATABASE_OFFSET + 7
	Public Const DB_MONTHLY_ATTACH_ERR As Decimal = DATABASE_OFFSET + 8
	Public Const DB_MONTHLY_TRUSTWORTHY_ERR As Decimal = DATABASE_OFFSET + 9
	Public Const DB_MONTHLY_COPY_ATTACH_ERR As Decimal = DATABASE_OFFSET + 10
	Public Const DB_MONTHLY_COPY_TRUSTWORTHY_ERR As Decimal = DATABASE_OFFSET + 11
	Public Const DB_MONTHLY_CHANGE_MESACTIONDB_ERR As Decimal = DATABASE_OFFSET + 12
	Public Const DB_MONTHLY_DATA_TABLE_CLEAR_ERR As Decimal = DATABASE_OFFSET + 13
	Public Const DB_PROCESS_FLAG_RESET_ERR As Decimal = DATABASE_OFFSET + 14

    ''' <summary>
    ''' Read and save failures come in pairs, a read error followed by its save error (+15/+16,
    ''' +17/+18, +19/+20). The next block follows the same pattern.
    ''' </summary>
    Public Const DB_CF_ALARM_CSV_READ_ERR As Decimal = DATABASE_OFFSET + 15
    Public Const DB_CF_ALARM_DB_SAVE_ERR As Decimal = DATABASE_OFFSET + 16
    Public Const DB_CF_SAMPLING_CSV_READ_ERR As Decimal = DATABASE_OFFSET + 17
    Public Const DB_CF_SAMPLING_DB_SAVE_ERR As Decimal = DATABASE_OFFSET + 18
    Public Const DB_CF_SCREEN_READ_ERR As Decimal = DATABASE_OFFSET + 19
    Public Const DB_CF_SCREEN_DB_SAVE_ERR As Decimal = DATABASE_OFFSET + 20

    ''' <summary>
    ''' Same read/save pairing as the block above, continuing at +21 through +24.
    ''' </summary>
    Public Const DB_SRAM_ALARM_CSV_READ_ERR As Decimal = DATABASE_OFFSET + 21
    Public Const DB_SRAM_ALARM_DB_SAVE_ERR As Decimal = DATABASE_OFFSET + 22
    Public Const DB_SRAM_SAMPLING_CSV_READ_ERR As Decimal = DATABASE_OFFSET + 23
    Public Const DB_SRAM_SAMPLING_DB_SAVE_ERR As Decimal = DATABASE_OFFSET + 24

	Public Const DB_RECIPE_TABLE_CHECK_ERR As Decimal = DATABASE_OFFSET + 25
	Public Const DB_RECIPE_TABLE_GET_ERR As Decimal = DATABASE_OFFSET + 26
	Public Const DB_RECIPE_TABLE_STRING_GET_ERR As Decimal = DATABASE_OFFSET + 27
	Public Const DB_RECIPE_INDEX_GET_ERR As Decimal = DATABASE_OFFSET + 28
    ''' <summary>
    ''' +29 to +31 cover update/insert, delete and read on one table.
    ''' </summary>
    Public Const DB_A_TABLE_UPDATE_INSERT_ERR As Decimal = DATABASE_OFFSET + 29
    Public Const DB_A_TABLE_DELETE_ERR As Decimal = DATABASE_OFFSET + 30
    Public Const DB_A_TABLE_READ_ERR As Decimal = DATABASE_OFFSET + 31
	
    ''' <summary>
    ''' The ACTUAL block (+32 to +45) and the PROCESS block (+46 to +61) use similar names but not
    ''' the same order. The distance between matching names is therefore not fixed: the MASK codes
    ''' are 14 apart (+32 and +46), but the TAGNAME codes are 17 apart (+33 and +50). Look each code
    ''' up by name rather than by arithmetic.
    ''' </summary>
    Public Const DB_ACTUAL_CONV_MASK_ERR As Decimal = DATABASE_OFFSET + 32
    Public Const DB_ACTUAL_CONV_TAGNAME_ERR As Decimal = DATABASE_OFFSET + 33
    Public Const DB_ACTUAL_CONV_INPUT_RANGE_ERR As Decimal = DATABASE_OFFSET + 34
    Public Const DB_ACTUAL_CONV_CALC_ERR As Decimal = DATABASE_OFFSET + 35
    Public Const DB_ACTUAL_CONV_DATA_TYPE_ERR As Decimal = DATABASE_OFFSET + 36
    Public Const DB_ACTUAL_CONV_ERR As Decimal = DATABASE_OFFSET + 37
    Public Const DB_ACTUAL_TABLE_CHECK_ERR As Decimal = DATABASE_OFFSET + 38
    Public Const DB_ACTUAL_CLEATE_TABLE_ERR As Decimal = DATABASE_OFFSET + 39
    Public Const DB_ACTUAL_FIELD_CHECK_ERR As Decimal = DATABASE_OFFSET + 40
    Public Const DB_ACTUAL_CLEATE_FIELD_ERR As Decimal = DATABASE_OFFSET + 41
    Public Const DB_ACTUAL_TABLE_INSERT_ERR As Decimal = DATABASE_OFFSET + 42
    Public Const DB_ACTUAL_LIMIT_CONTROL_ERR As Decimal = DATABASE_OFFSET + 43
    Public Const DB_ACTUAL_ACHIEVEMENT_RATE_ERR As Decimal = DATABASE_OFFSET + 44
    Public Const DB_ACTUAL_MAIL_SEND_ERR As Decimal = DATABASE_OFFSET + 45

    ''' <summary>
    ''' Unlike the ACTUAL block, this block has three STRING codes (+47 to +49) and no
    ''' achievement-rate code. That difference is why its offsets drift against the ACTUAL block.
    ''' </summary>
    Public Const DB_PROCESS_CONV_MASK_ERR As Decimal = DATABASE_OFFSET + 46
    Public Const DB_PROCESS_CONV_STRING_TABLE_ERR As Decimal = DATABASE_OFFSET + 47
    Public Const DB_PROCESS_CONV_STRING_QUERY_ERR As Decimal = DATABASE_OFFSET + 48
    Public Const DB_PROCESS_CONV_STRING_DIGITAL_ERR As Decimal = DATABASE_OFFSET + 49
    Public Const DB_PROCESS_CONV_TAGNAME_ERR As Decimal = DATABASE_OFFSET + 50
    Public Const DB_PROCESS_CONV_INPUT_RANGE_ERR As Decimal = DATABASE_OFFSET + 51
    Public Const DB_PROCESS_CONV_CALC_ERR As Decimal = DATABASE_OFFSET + 52
    Public Const DB_PROCESS_CONV_DATA_TYPE_ERR As Decimal = DATABASE_OFFSET + 53
    Public Const DB_PROCESS_CONV_ERR As Decimal = DATABASE_OFFSET + 54
    Public Const DB_PROCESS_TABLE_CHECK_ERR As Decimal = DATABASE_OFFSET + 55
    Public Const DB_PROCESS_CLEATE_TABLE_ERR As Decimal = DATABASE_OFFSET + 56
    Public Const DB_PROCESS_FIELD_CHECK_ERR As Decimal = DATABASE_OFFSET + 57
    Public Const DB_PROCESS_CLEATE_FIELD_ERR As Decimal = DATABASE_OFFSET + 58
    Public Const DB_PROCESS_TABLE_INSERT_ERR As Decimal = DATABASE_OFFSET + 59
    Public Const DB_PROCESS_LIMIT_CONTROL_ERR As Decimal = DATABASE_OFFSET + 60
    Public Const DB_PROCESS_MAIL_SEND_ERR As Decimal = DATABASE_OFFSET + 61

	''' <summary>
	''' +62 to +65 form one group of four related failures.
	''' </summary>
	Public Const DB_MULTI_GET_TABLE_INFO_ERR As Decimal = DATABASE_OFFSET + 62
	Public Const DB_MULTI_GET_RECIPE_ERR As Decimal = DATABASE_OFFSET + 63
	Public Const DB_MULTI_FROM_TEXT_FILE_ERR As Decimal = DATABASE_OFFSET + 64
	Public Const DB_MULTI_FROM_IMAGE_FILE_ERR As Decimal = DATABASE_OFFSET + 65

    Public Const DB_TAG_NAME_TABLE_READ_ERR As Decimal = DATABASE_OFFSET + 66

    ''' <summary>
    ''' These field-type codes sit after the other groups instead of inside the ACTUAL and PROCESS
    ''' blocks. Adding them this way left every earlier value unchanged.
    ''' </summary>
    Public Const DB_ACTUAL_FIELD_TYPE_ERR As Decimal = DATABASE_OFFSET + 67
    Public Const DB_PROCESS_FIELD_TYPE_ERR As Decimal = DATABASE_OFFSET + 68

    Public Const DB_TAG_TYPE_ERR As Decimal = DATABASE_OFFSET + 69

    ''' <summary>
    ''' Highest database code: DATABASE_OFFSET + 70 = -1062205817. Adding the next code at +71 keeps
    ''' every existing value the same.
    ''' </summary>
    Public Const DB_TAG_TYPE_GET_ERR As Decimal = DATABASE_OFFSET + 70

End Module
