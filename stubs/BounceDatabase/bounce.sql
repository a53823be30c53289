-- Stand-in for the Bounce database of the Bounce server (which drives the radio communicators and the
-- EPOP labels and is not rebuilt here). Script for the SQL Server stand-in (stubs/SqlServerStub):
-- the tables, views and stored procedures that 001 CALDEZOBounce calls, written from their callers in
-- plain statements, and the rows 001 reads but never writes. No licence key: license_tbl holds an
-- empty base row that ApplyLicense fills.

CREATE TABLE system_tbl (
    system_id int NOT NULL PRIMARY KEY,
    installation_name nvarchar(100) NULL,
    auditLogs int NOT NULL DEFAULT 0,
    imageHistory int NOT NULL DEFAULT 0,
    LockDb int NOT NULL DEFAULT 0,
    multicastResyncPeriod int NOT NULL DEFAULT 0,
    groupUpdateRetransTotal int NOT NULL DEFAULT 0,
    groupUpdateRetransDelay int NOT NULL DEFAULT 0,
    allowDuplicateImageUpdates int NOT NULL DEFAULT 0,
    autoEnableAntenna int NOT NULL DEFAULT 0,
    epopStats int NOT NULL DEFAULT 0,
    maxPagesSupported int NOT NULL DEFAULT 3,
    networkID int NOT NULL DEFAULT 0,
    radiosEnabled int NOT NULL DEFAULT 0,
    country nvarchar(10) NOT NULL DEFAULT 'EU'
)
GO
CREATE TABLE version_tbl (
    version_id int IDENTITY(1,1) PRIMARY KEY,
    component nvarchar(50) NOT NULL,
    version nvarchar(50) NOT NULL
)
GO
CREATE TABLE license_tbl (
    license_id int IDENTITY(1,1) PRIMARY KEY,
    company_name nvarchar(255) NOT NULL DEFAULT '',
    lkey nvarchar(50) NOT NULL DEFAULT '',
    ltype int NOT NULL,
    vtype int NOT NULL DEFAULT 0
)
GO
CREATE TABLE application_tbl (
    application_id int IDENTITY(1,1) PRIMARY KEY,
    name nvarchar(50) NOT NULL
)
GO
CREATE TABLE alert_tbl (
    alert_id int IDENTITY(1,1) PRIMARY KEY,
    alert_level int NOT NULL,
    alert_type int NOT NULL,
    message nvarchar(1000) NULL,
    alert_key nvarchar(50) NULL,
    localisation_key nvarchar(255) NULL,
    localisation_data nvarchar(1000) NULL,
    time_stamp datetime NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE antenna_tbl (
    antenna_id int IDENTITY(1,1) PRIMARY KEY,
    serialNumber nvarchar(30) NOT NULL,
    name nvarchar(100) NULL,
    hostname nvarchar(50) NULL,
    model nvarchar(50) NULL,
    updateChannel int NOT NULL DEFAULT 0,
    type int NOT NULL DEFAULT 0,
    enabled int NOT NULL DEFAULT 0,
    location int NOT NULL DEFAULT 0,
    rfVersion int NOT NULL DEFAULT 3,
    txPower int NOT NULL DEFAULT 5,
    txConfigPower int NOT NULL DEFAULT 5,
    txEPOPPower int NOT NULL DEFAULT 5,
    txEPOPConfigPower int NOT NULL DEFAULT 5,
    packetRetries int NOT NULL DEFAULT 3,
    timeslotRetries int NOT NULL DEFAULT 3,
    waitingforDataRetries int NOT NULL DEFAULT 3,
    in_use int NOT NULL DEFAULT 0,
    communicator_detected int NOT NULL DEFAULT 0,
    fw_major int NOT NULL DEFAULT 0,
    fw_minor int NOT NULL DEFAULT 0,
    fw_build int NOT NULL DEFAULT 0
)
GO
CREATE TABLE display_tbl (
    display_id int IDENTITY(1,1) PRIMARY KEY,
    serialNumber nvarchar(50) NOT NULL,
    rfVersion int NOT NULL DEFAULT 3,
    antenna_id int NULL,
    slot int NOT NULL DEFAULT 0,
    configured int NOT NULL DEFAULT 0,
    dtype int NOT NULL DEFAULT 0,
    lcmType int NOT NULL DEFAULT 0,
    maxPages int NOT NULL DEFAULT 0,
    pixelWidth int NOT NULL DEFAULT 0,
    pixelHeight int NOT NULL DEFAULT 0,
    screenCol int NOT NULL DEFAULT 0,
    screenRow int NOT NULL DEFAULT 0,
    fw_type int NOT NULL DEFAULT 0,
    fw_major int NOT NULL DEFAULT 0,
    fw_minor int NOT NULL DEFAULT 0,
    fw_build int NOT NULL DEFAULT 0,
    fw_info nvarchar(100) NULL,
    extendedRoamingSupport int NOT NULL DEFAULT 0,
    extendedRoamingActive int NOT NULL DEFAULT 0,
    image_id int NULL,
    lastProductUpdateId int NULL,
    lastUpdate int NULL,
    lastRetryCount int NULL,
    lastFailedReason int NULL,
    lastRSSI int NULL,
    lastBatteryLevel float NULL,
    lastTemperature float NULL,
    lastUpdateTime datetime NULL
)
GO
CREATE TABLE product_tbl (
    product_id int IDENTITY(1,1) PRIMARY KEY,
    externalIdentifier nvarchar(50) NOT NULL,
    description nvarchar(100) NOT NULL DEFAULT '',
    details nvarchar(200) NOT NULL DEFAULT '',
    page_displayed_image_set int NOT NULL DEFAULT 0,
    page1_image_set int NOT NULL DEFAULT 0,
    page2_image_set int NOT NULL DEFAULT 0,
    page3_image_set int NOT NULL DEFAULT 0,
    page4_image_set int NOT NULL DEFAULT 0,
    page5_image_set int NOT NULL DEFAULT 0,
    page6_image_set int NOT NULL DEFAULT 0
)
GO
CREATE TABLE assigned_display_tbl (
    display_id int NOT NULL PRIMARY KEY,
    product_id int NOT NULL
)
GO
CREATE TABLE api_image_tbl (
    image_id int IDENTITY(1,1) PRIMARY KEY,
    image varbinary(max) NULL,
    default_image varbinary(max) NULL,
    width int NULL,
    height int NULL,
    dtype int NULL,
    ImageKey nvarchar(255) NULL,
    image_type int NULL
)
GO
CREATE TABLE api_product_update_images_tbl (
    api_product_update_images_id int IDENTITY(1,1) PRIMARY KEY,
    product_id int NOT NULL,
    image_id_400x160 int NOT NULL DEFAULT 1,
    image_id_320x240 int NOT NULL DEFAULT 1,
    image_id_640x240 int NOT NULL DEFAULT 1,
    image_id_224x90 int NOT NULL DEFAULT 1,
    image_id_240x96 int NOT NULL DEFAULT 1,
    image_id_480x360 int NOT NULL DEFAULT 1,
    image_id_segSM int NOT NULL DEFAULT 1,
    displayed int NOT NULL DEFAULT 0,
    page int NOT NULL DEFAULT 1,
    template_name nvarchar(125) NULL
)
GO
CREATE TABLE api_product_update_tbl (
    api_product_update_id int IDENTITY(1,1) PRIMARY KEY,
    product_id int NOT NULL,
    application_id int NOT NULL,
    update_images_id int NULL,
    priority int NOT NULL DEFAULT 200,
    update_page int NOT NULL DEFAULT 1,
    show_update int NOT NULL DEFAULT 1,
    cAction int NOT NULL DEFAULT 10,
    update_tag nvarchar(100) NULL,
    template_name nvarchar(125) NULL,
    time_stamp datetime NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE api_queue_tbl (
    api_queue_id int IDENTITY(1,1) PRIMARY KEY,
    api_product_update_id int NOT NULL
)
GO
CREATE TABLE status_product_update_tbl (
    status_product_update_id int IDENTITY(1,1) PRIMARY KEY,
    api_product_update_id int NOT NULL,
    application_id int NOT NULL,
    product_id int NOT NULL,
    status int NOT NULL,
    update_page int NOT NULL,
    show_update int NOT NULL,
    cAction int NOT NULL,
    update_tag nvarchar(100) NULL,
    time_stamp datetime NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE api_group_update_tbl (
    api_group_update_id int IDENTITY(1,1) PRIMARY KEY,
    application_id int NOT NULL,
    group_type_id int NOT NULL,
    update_page int NOT NULL,
    priority int NOT NULL,
    update_tag nvarchar(100) NULL
)
GO
CREATE TABLE bounce_manager_queue_tbl (
    bounce_manager_queue_id int IDENTITY(1,1) PRIMARY KEY,
    display_id int NULL,
    antenna_id int NULL,
    application_id int NULL,
    rfVersion int NULL,
    cAction int NOT NULL,
    priority int NOT NULL DEFAULT 200,
    slot int NULL,
    update_page int NULL,
    show_update int NULL,
    retries int NOT NULL DEFAULT 0,
    processing int NOT NULL DEFAULT 0,
    possible_roam int NOT NULL DEFAULT 0,
    api_product_update_id int NULL,
    params1 nvarchar(100) NULL,
    params2 nvarchar(100) NULL,
    update_tag nvarchar(100) NULL,
    roam_id nvarchar(50) NULL,
    queueTime datetime NOT NULL DEFAULT GETDATE(),
    scheduleTime datetime NOT NULL DEFAULT GETDATE()
)
GO
CREATE TABLE display_retry_configuration_tbl (
    retry_configuration_id int NOT NULL PRIMARY KEY,
    Period1TimeSpan int NOT NULL, Period1Attempts int NOT NULL,
    Period2TimeSpan int NOT NULL, Period2Attempts int NOT NULL,
    Period3TimeSpan int NOT NULL, Period3Attempts int NOT NULL,
    Period4TimeSpan int NOT NULL, Period4Attempts int NOT NULL,
    Period5TimeSpan int NOT NULL, Period5Attempts int NOT NULL
)
GO
CREATE TABLE cAction_retry_configuration_tbl (
    cAction int NOT NULL PRIMARY KEY,
    Period1TimeSpan int NOT NULL, Period1Attempts int NOT NULL,
    Period2TimeSpan int NOT NULL, Period2Attempts int NOT NULL,
    Period3TimeSpan int NOT NULL, Period3Attempts int NOT NULL,
    Period4TimeSpan int NOT NULL, Period4Attempts int NOT NULL,
    Period5TimeSpan int NOT NULL, Period5Attempts int NOT NULL
)
GO
CREATE TABLE template_collection_tbl (
    template_collection_id int IDENTITY(1,1) PRIMARY KEY,
    data varbinary(max) NULL,
    name nvarchar(300) NULL
)
GO
CREATE TABLE expected_display_firmware_tbl (
    type int NOT NULL PRIMARY KEY,
    major int NOT NULL,
    minor int NOT NULL,
    build int NOT NULL
)
GO
CREATE TABLE audit_display_unconfigure_tbl (
    audit_display_unconfigure_id int IDENTITY(1,1) PRIMARY KEY,
    epopSerialNumber nvarchar(50) NOT NULL,
    result int NOT NULL,
    additional_info int NULL
)
GO
CREATE TABLE audit_display_ping_tbl (
    audit_display_ping_id int IDENTITY(1,1) PRIMARY KEY,
    bounce_manager_queue_id int NULL,
    update_tag nvarchar(100) NULL,
    epopSerialNumber nvarchar(50) NOT NULL,
    antennaSerialNumber nvarchar(30) NULL,
    lastSuccessfulServer nvarchar(50) NULL,
    result int NOT NULL,
    numberOfUpdates int NULL,
    timer float NULL,
    temperature float NULL,
    battery_level float NULL
)
GO
CREATE TABLE audit_epop_stats_tbl (
    audit_id int IDENTITY(1,1) PRIMARY KEY,
    time_stamp datetime NOT NULL DEFAULT GETDATE(),
    antennaSerialNumber nvarchar(30) NULL,
    displaySerialNumber nvarchar(50) NULL,
    bounce_manager_queue_id int NULL,
    result int NOT NULL DEFAULT 0,
    RSSI int NOT NULL DEFAULT 0,
    LQI int NOT NULL DEFAULT 0,
    packetErrors int NOT NULL DEFAULT 0,
    transmissionFailures int NOT NULL DEFAULT 0,
    missedSyncPackets int NOT NULL DEFAULT 0,
    numberOfResyncs int NOT NULL DEFAULT 0,
    numberOfUpdates int NOT NULL DEFAULT 0
)
GO
CREATE TABLE audit_antenna_get_epop_stats_tbl (
    audit_id int IDENTITY(1,1) PRIMARY KEY,
    time_stamp datetime NOT NULL DEFAULT GETDATE(),
    antennaSerialNumber nvarchar(30) NULL,
    displaySerialNumber nvarchar(50) NULL,
    bounce_manager_queue_id int NULL,
    LQI bigint NOT NULL DEFAULT 0,
    RSSI bigint NOT NULL DEFAULT 0,
    sessionsOutstanding bigint NOT NULL DEFAULT 0,
    packetErrors bigint NOT NULL DEFAULT 0,
    averageWindowSize bigint NOT NULL DEFAULT 0,
    retransReRequest bigint NOT NULL DEFAULT 0,
    retransTimeout bigint NOT NULL DEFAULT 0,
    wakeupFailures bigint NOT NULL DEFAULT 0,
    sessionTime bigint NOT NULL DEFAULT 0,
    invalidPacketCount bigint NOT NULL DEFAULT 0,
    packetSuccess bigint NOT NULL DEFAULT 0,
    lbtBackoff bigint NOT NULL DEFAULT 0,
    sessionFail int NOT NULL DEFAULT 0
)
GO
CREATE TABLE audit_antenna_get_ec_stats_tbl (
    audit_id int IDENTITY(1,1) PRIMARY KEY,
    time_stamp datetime NOT NULL DEFAULT GETDATE(),
    antennaSerialNumber nvarchar(30) NULL,
    RSSI bigint NOT NULL DEFAULT 0,
    averageWindowSize bigint NOT NULL DEFAULT 0,
    retransReRequest bigint NOT NULL DEFAULT 0,
    retransTimeout bigint NOT NULL DEFAULT 0,
    wakeupFailures bigint NOT NULL DEFAULT 0,
    lbtBackoff bigint NOT NULL DEFAULT 0,
    invalidPacketCount bigint NOT NULL DEFAULT 0
)
GO
CREATE TABLE audit_display_image_update_tbl (
    audit_display_image_update_id int IDENTITY(1,1) PRIMARY KEY,
    bounce_manager_queue_id int NULL,
    update_tag nvarchar(100) NULL,
    product_update_id int NULL,
    retries int NOT NULL DEFAULT 0,
    result int NOT NULL DEFAULT 0
)
GO

-- Views read by 001.
CREATE VIEW EPOPsRequiringFirmwareUpgrade_vw AS
SELECT D.serialNumber FROM display_tbl D INNER JOIN expected_display_firmware_tbl E ON E.type = D.fw_type
WHERE D.fw_major <> E.major OR D.fw_minor <> E.minor OR D.fw_build <> E.build
GO
CREATE VIEW Product_Batch_Status_vw AS
SELECT P.externalIdentifier AS ProductSKU,
       CASE WHEN S.status IN (-3, -2, -1, 2) THEN 0 ELSE 1 END AS status,
       CASE WHEN S.status < 0 THEN S.status END AS failure_reason,
       S.time_stamp,
       CASE WHEN U.cAction = 19 THEN 3 WHEN U.show_update = 1 THEN 1 ELSE 2 END AS action,
       U.update_page AS page, U.update_tag AS batch
FROM api_product_update_tbl U INNER JOIN product_tbl P ON P.product_id = U.product_id
LEFT JOIN status_product_update_tbl S ON S.api_product_update_id = U.api_product_update_id
GO
CREATE VIEW EPOP_Batch_Status_vw AS
SELECT D.serialNumber AS epopSerialNumber, P.externalIdentifier AS ProductSKU,
       CASE WHEN D.lastProductUpdateId = U.api_product_update_id THEN 0 ELSE 1 END AS status,
       CASE WHEN D.lastProductUpdateId = U.api_product_update_id AND D.lastUpdate <> 1 THEN D.lastFailedReason END AS failure_reason,
       CASE WHEN D.lastProductUpdateId = U.api_product_update_id THEN D.lastUpdateTime END AS time_stamp,
       CASE WHEN U.cAction = 19 THEN 19 WHEN U.show_update = 1 THEN 1 ELSE 2 END AS action,
       U.update_page AS page, U.update_tag AS batch
FROM api_product_update_tbl U INNER JOIN product_tbl P ON P.product_id = U.product_id
INNER JOIN assigned_display_tbl A ON A.product_id = U.product_id
INNER JOIN display_tbl D ON D.display_id = A.display_id
GO
CREATE VIEW EPOP_communicator_rfStats_vw AS
SELECT A.time_stamp, A.antennaSerialNumber, A.displaySerialNumber, ISNULL(B.result, 0) AS result,
       ISNULL(B.product_update_id, -1) AS product_update_id, A.bounce_manager_queue_id, A.audit_id,
       ISNULL(B.retries, 0) AS RetryCount, A.LQI, A.RSSI, A.sessionsOutstanding, A.packetErrors, A.averageWindowSize,
       A.retransReRequest, A.retransTimeout, A.wakeupFailures, A.sessionTime, A.invalidPacketCount, A.packetSuccess,
       A.lbtBackoff, A.sessionFail
FROM audit_antenna_get_epop_stats_tbl A
LEFT JOIN audit_display_image_update_tbl B ON B.bounce_manager_queue_id = A.bounce_manager_queue_id
GO

-- Stored procedures called by 001 (parameters as the callers send them).
CREATE PROCEDURE InsertAlert @alert_level int, @alert_type int, @message nvarchar(1000), @key nvarchar(50),
    @localisation_key nvarchar(255), @localisation_data nvarchar(1000)
AS
BEGIN
    INSERT INTO alert_tbl (alert_level, alert_type, message, alert_key, localisation_key, localisation_data)
    VALUES (@alert_level, @alert_type, @message, @key, @localisation_key, @localisation_data)
END
GO
CREATE PROCEDURE BounceAPICurrentPageProductImageKeys @product_id int, @page int, @displayed int
AS
BEGIN
    SELECT I.ImageKey, I.image_id
    FROM product_tbl P
    INNER JOIN api_product_update_images_tbl S ON S.api_product_update_images_id =
        CASE WHEN @displayed = 1 THEN P.page_displayed_image_set WHEN @page = 1 THEN P.page1_image_set
             WHEN @page = 2 THEN P.page2_image_set WHEN @page = 3 THEN P.page3_image_set WHEN @page = 4 THEN P.page4_image_set
             WHEN @page = 5 THEN P.page5_image_set WHEN @page = 6 THEN P.page6_image_set END
    INNER JOIN api_image_tbl I ON I.image_id IN (S.image_id_400x160, S.image_id_320x240, S.image_id_640x240,
        S.image_id_224x90, S.image_id_240x96, S.image_id_480x360, S.image_id_segSM)
    WHERE P.product_id = @product_id AND I.ImageKey IS NOT NULL
END
GO
CREATE PROCEDURE UpdateImages_BounceAPI @p_ImageData varbinary(max), @p_ImageWidth int, @p_ImageHeight int, @p_dType int,
    @p_Imagekey nvarchar(255), @p_ImageType int
AS
BEGIN
    INSERT INTO api_image_tbl (image, width, height, dtype, ImageKey, image_type)
    VALUES (@p_ImageData, @p_ImageWidth, @p_ImageHeight, @p_dType, @p_Imagekey, @p_ImageType)
    SELECT SCOPE_IDENTITY()
END
GO
CREATE PROCEDURE DisplayAssign @epop_serialNumber nvarchar(50), @product_externalIdentifier nvarchar(50), @epop_rfVersion int, @antenna_id int
AS
BEGIN
    DECLARE @display_id int
    DECLARE @product_id int
    SELECT @display_id = display_id FROM display_tbl WHERE serialNumber = @epop_serialNumber
    SELECT @product_id = product_id FROM product_tbl WHERE externalIdentifier = @product_externalIdentifier
    IF @display_id IS NULL OR @product_id IS NULL
        RETURN 0
    DELETE FROM assigned_display_tbl WHERE display_id = @display_id
    INSERT INTO assigned_display_tbl (display_id, product_id) VALUES (@display_id, @product_id)
    RETURN 1
END
GO
-- display_tbl.configured: 0 network configuring, 1 system configuring, 2 configured (EpopConfigurationState 1..3).
CREATE PROCEDURE EpopConfigurationState @serialNumber nvarchar(50)
AS
BEGIN
    DECLARE @cstate int
    SELECT @cstate = configured + 1 FROM display_tbl WHERE serialNumber = @serialNumber
    RETURN ISNULL(@cstate, 0)
END
GO
-- EpopFullyConfiguredInfo: 0 not configured, 1 configuration image in progress, 2 done, -1..-4 its failures.
CREATE PROCEDURE EpopFullyConfiguredState @serialNumber nvarchar(50)
AS
BEGIN
    DECLARE @cinfo int
    SELECT @cinfo = CASE WHEN configured <> 2 THEN 0 WHEN lastUpdate IS NULL THEN 1 WHEN lastUpdate = 1 THEN 2
                         WHEN lastFailedReason = 6 THEN -1 WHEN lastFailedReason = 7 THEN -2 WHEN lastFailedReason = 9 THEN -4 ELSE -3 END
    FROM display_tbl WHERE serialNumber = @serialNumber
    RETURN ISNULL(@cinfo, 0)
END
GO
CREATE PROCEDURE BounceAPI_GetEPOPImageId @serial_number nvarchar(50)
AS
BEGIN
    DECLARE @image_id int
    SELECT @image_id = CASE D.dtype WHEN 1 THEN S.image_id_400x160 WHEN 2 THEN S.image_id_320x240 WHEN 3 THEN S.image_id_640x240
                            WHEN 4 THEN S.image_id_224x90 WHEN 5 THEN S.image_id_240x96 WHEN 6 THEN S.image_id_480x360
                            WHEN 7 THEN S.image_id_segSM END
    FROM display_tbl D
    INNER JOIN assigned_display_tbl A ON A.display_id = D.display_id
    INNER JOIN product_tbl P ON P.product_id = A.product_id
    INNER JOIN api_product_update_images_tbl S ON S.api_product_update_images_id = P.page_displayed_image_set
    WHERE D.serialNumber = @serial_number
    RETURN ISNULL(@image_id, 0)
END
GO
-- One row per stored image of the product's current page and displayed image sets (EPOPType as in 001).
CREATE PROCEDURE BounceAPI_GetProductImageIdSet @external_identifier nvarchar(50)
AS
BEGIN
    SELECT S.displayed, S.page, CASE I.dtype WHEN 1 THEN 2 WHEN 2 THEN 3 WHEN 4 THEN 1 WHEN 5 THEN 4 WHEN 6 THEN 5 WHEN 7 THEN 6 ELSE 0 END AS EPOPType,
           I.image_id, I.image
    FROM product_tbl P
    INNER JOIN api_product_update_images_tbl S ON S.api_product_update_images_id IN (P.page_displayed_image_set, P.page1_image_set,
        P.page2_image_set, P.page3_image_set, P.page4_image_set, P.page5_image_set, P.page6_image_set)
    INNER JOIN api_image_tbl I ON I.image_id IN (S.image_id_400x160, S.image_id_320x240, S.image_id_640x240,
        S.image_id_224x90, S.image_id_240x96, S.image_id_480x360, S.image_id_segSM)
    WHERE P.externalIdentifier = @external_identifier AND I.image IS NOT NULL
END
GO
CREATE PROCEDURE ProductPageValid @product_id int, @page int
AS
BEGIN
    DECLARE @image_set int
    SELECT @image_set = CASE @page WHEN 1 THEN page1_image_set WHEN 2 THEN page2_image_set WHEN 3 THEN page3_image_set
                                   WHEN 4 THEN page4_image_set WHEN 5 THEN page5_image_set WHEN 6 THEN page6_image_set END
    FROM product_tbl WHERE product_id = @product_id
    RETURN ISNULL(@image_set, 0)
END
GO
-- Makes the image set the product's image for the page (and its displayed image when shown).
CREATE PROCEDURE UpdateProductPageImageSet_ImageSetUpdate @product_id int, @image_set int, @page int, @show_image int,
    @template_name nvarchar(125), @update_tag nvarchar(100)
AS
BEGIN
    UPDATE product_tbl SET
        page1_image_set = CASE WHEN @page = 1 THEN @image_set ELSE page1_image_set END,
        page2_image_set = CASE WHEN @page = 2 THEN @image_set ELSE page2_image_set END,
        page3_image_set = CASE WHEN @page = 3 THEN @image_set ELSE page3_image_set END,
        page4_image_set = CASE WHEN @page = 4 THEN @image_set ELSE page4_image_set END,
        page5_image_set = CASE WHEN @page = 5 THEN @image_set ELSE page5_image_set END,
        page6_image_set = CASE WHEN @page = 6 THEN @image_set ELSE page6_image_set END,
        page_displayed_image_set = CASE WHEN @show_image = 1 THEN @image_set ELSE page_displayed_image_set END
    WHERE product_id = @product_id
END
GO
-- Stores the image set for the page and queues the update for the Bounce server; returns the update handle.
CREATE PROCEDURE BounceAPI_ProductUpdateRequest @product_id int, @application_id int, @update_images_id int, @priority int,
    @update_page int, @update_tag nvarchar(100), @show_update int, @template_name nvarchar(125)
AS
BEGIN
    DECLARE @update_handle int
    UPDATE product_tbl SET
        page1_image_set = CASE WHEN @update_page = 1 THEN @update_images_id ELSE page1_image_set END,
        page2_image_set = CASE WHEN @update_page = 2 THEN @update_images_id ELSE page2_image_set END,
        page3_image_set = CASE WHEN @update_page = 3 THEN @update_images_id ELSE page3_image_set END,
        page4_image_set = CASE WHEN @update_page = 4 THEN @update_images_id ELSE page4_image_set END,
        page5_image_set = CASE WHEN @update_page = 5 THEN @update_images_id ELSE page5_image_set END,
        page6_image_set = CASE WHEN @update_page = 6 THEN @update_images_id ELSE page6_image_set END,
        page_displayed_image_set = CASE WHEN @show_update = 1 THEN @update_images_id ELSE page_displayed_image_set END
    WHERE product_id = @product_id
    INSERT INTO api_product_update_tbl (product_id, application_id, update_images_id, priority, update_page, show_update, cAction, update_tag, template_name)
    VALUES (@product_id, @application_id, @update_images_id, @priority, @update_page, @show_update, 10, @update_tag, @template_name)
    SET @update_handle = SCOPE_IDENTITY()
    INSERT INTO api_queue_tbl (api_product_update_id) VALUES (@update_handle)
    RETURN @update_handle
END
GO
-- Number of configured EPOPs of the product that do not show an image of the given image set.
CREATE PROCEDURE DuplicateProductImageUpdate_NumEPOPsRequiringUpdate @product_id int, @update_images_id int, @update_page int, @show_update int
AS
BEGIN
    DECLARE @need_updating int
    SELECT @need_updating = COUNT(*)
    FROM assigned_display_tbl A
    INNER JOIN display_tbl D ON D.display_id = A.display_id
    INNER JOIN api_product_update_images_tbl S ON S.api_product_update_images_id = @update_images_id
    WHERE A.product_id = @product_id AND D.configured = 2
      AND (D.image_id IS NULL OR D.image_id NOT IN (S.image_id_400x160, S.image_id_320x240, S.image_id_640x240,
           S.image_id_224x90, S.image_id_240x96, S.image_id_480x360, S.image_id_segSM))
    RETURN @need_updating
END
GO
CREATE PROCEDURE API_GetCompletedProductUpdates @application_id int
AS
BEGIN
    SELECT S.api_product_update_id, S.update_tag, P.externalIdentifier AS external_product_id, S.status, S.update_page, S.cAction, S.show_update
    FROM status_product_update_tbl S LEFT JOIN product_tbl P ON P.product_id = S.product_id
    WHERE S.application_id = @application_id AND S.status IN (-3, -2, -1, 2)
END
GO
CREATE PROCEDURE BounceAPI_GetLastCompletedUpdateInfo @extenal_identifier nvarchar(50)
AS
BEGIN
    SELECT D.serialNumber AS displaySerialNumber, P.externalIdentifier, S.update_tag, D.lastUpdate, D.lastBatteryLevel, D.lastTemperature,
           D.lastRetryCount, D.lastFailedReason, D.lastUpdateTime, D.lastRSSI, S.update_page, S.show_update, S.cAction,
           AN.serialNumber AS antennaSerialNumber
    FROM display_tbl D
    INNER JOIN assigned_display_tbl A ON A.display_id = D.display_id
    INNER JOIN product_tbl P ON P.product_id = A.product_id
    INNER JOIN status_product_update_tbl S ON S.api_product_update_id = D.lastProductUpdateId
    LEFT JOIN antenna_tbl AN ON AN.antenna_id = D.antenna_id
    WHERE P.externalIdentifier = @extenal_identifier
END
GO
-- Queues an image refresh of the EPOP's current image: 1 queued, -1 no valid image.
CREATE PROCEDURE BounceGUIForceEpopUpdate @serialNumber nvarchar(50)
AS
BEGIN
    IF NOT EXISTS (SELECT display_id FROM display_tbl WHERE serialNumber = @serialNumber AND image_id > 1)
        RETURN -1
    INSERT INTO bounce_manager_queue_tbl (display_id, antenna_id, rfVersion, cAction, slot, show_update)
    SELECT display_id, antenna_id, rfVersion, 10, slot, 1 FROM display_tbl WHERE serialNumber = @serialNumber
    RETURN 1
END
GO
-- Queues the display of the product's current image: 1 queued, -1 product has no valid image, -2 EPOP not assigned.
CREATE PROCEDURE BounceAPI_ForceEPOPToDisplayCurrentProductImage @serialNumber nvarchar(50)
AS
BEGIN
    DECLARE @image_set int
    SELECT @image_set = P.page_displayed_image_set FROM display_tbl D
    INNER JOIN assigned_display_tbl A ON A.display_id = D.display_id
    INNER JOIN product_tbl P ON P.product_id = A.product_id
    WHERE D.serialNumber = @serialNumber
    IF @image_set IS NULL
        RETURN -2
    IF @image_set <= 0
        RETURN -1
    INSERT INTO bounce_manager_queue_tbl (display_id, antenna_id, rfVersion, cAction, slot, show_update)
    SELECT display_id, antenna_id, rfVersion, 19, slot, 1 FROM display_tbl WHERE serialNumber = @serialNumber
    RETURN 1
END
GO
-- BouncePingStatus of the ping queued with this tag: 0 queued, 1 in progress, 2 done, -1 failed, -2 no such ping.
CREATE PROCEDURE BounceAPI_PingEPOPStatus @update_tag nvarchar(100)
AS
BEGIN
    DECLARE @result int
    SELECT @result = processing FROM bounce_manager_queue_tbl WHERE update_tag = @update_tag AND cAction = 13
    IF @result IS NOT NULL
        RETURN CASE WHEN @result = 0 THEN 0 ELSE 1 END
    SELECT @result = result FROM audit_display_ping_tbl WHERE update_tag = @update_tag
    IF @result IS NULL
        RETURN -2
    RETURN CASE WHEN @result = 1 THEN 2 ELSE -1 END
END
GO
-- BounceMarkEpopSwapOutStatus of the checker-board job queued with this tag (codes as for the ping).
CREATE PROCEDURE BounceAPI_EpopDisplayCheckerBoardStatus @update_tag nvarchar(100)
AS
BEGIN
    DECLARE @result int
    SELECT @result = processing FROM bounce_manager_queue_tbl WHERE update_tag = @update_tag AND cAction = 19
    IF @result IS NOT NULL
        RETURN CASE WHEN @result = 0 THEN 0 ELSE 1 END
    SELECT @result = result FROM audit_display_image_update_tbl WHERE update_tag = @update_tag
    IF @result IS NULL
        RETURN -2
    RETURN CASE WHEN @result = 1 THEN 2 ELSE -1 END
END
GO
-- Cancels the batch's updates still waiting in the API queue and its EPOP jobs.
CREATE PROCEDURE BounceAPI_CancelBatch @update_tag nvarchar(100)
AS
BEGIN
    INSERT INTO status_product_update_tbl (api_product_update_id, application_id, product_id, status, update_page, show_update, cAction, update_tag)
    SELECT U.api_product_update_id, U.application_id, U.product_id, -3, U.update_page, U.show_update, U.cAction, U.update_tag
    FROM api_product_update_tbl U INNER JOIN api_queue_tbl Q ON Q.api_product_update_id = U.api_product_update_id
    WHERE U.update_tag = @update_tag
    DELETE FROM api_queue_tbl WHERE api_product_update_id IN (SELECT api_product_update_id FROM api_product_update_tbl WHERE update_tag = @update_tag)
    UPDATE status_product_update_tbl SET status = -3 WHERE update_tag = @update_tag AND status IN (0, 1)
    DELETE FROM bounce_manager_queue_tbl WHERE update_tag = @update_tag
END
GO
CREATE PROCEDURE BounceAPIRestoreDefaultImages
AS
BEGIN
    UPDATE api_image_tbl SET image = default_image WHERE image_id <= 22
END
GO
-- Queue totals, for one communicator or (NULL) for the whole system; no row for an unknown communicator.
CREATE PROCEDURE BounceAPI_CurrentWorkQueueInfo @communicator_serial_number nvarchar(30)
AS
BEGIN
    SELECT
        (SELECT COUNT(*) FROM bounce_manager_queue_tbl Q WHERE Q.processing = 1 AND Q.retries = 0 AND (@communicator_serial_number IS NULL OR Q.antenna_id = AN.antenna_id)) AS EPOPs_processing,
        (SELECT COUNT(*) FROM bounce_manager_queue_tbl Q WHERE Q.retries > 0 AND (@communicator_serial_number IS NULL OR Q.antenna_id = AN.antenna_id)) AS EPOPs_retrying,
        (SELECT COUNT(*) FROM bounce_manager_queue_tbl Q WHERE Q.processing = 0 AND (@communicator_serial_number IS NULL OR Q.antenna_id = AN.antenna_id)) AS EPOPs_queued,
        (SELECT COUNT(*) FROM bounce_manager_queue_tbl Q WHERE Q.possible_roam = 1 AND (@communicator_serial_number IS NULL OR Q.antenna_id = AN.antenna_id)) AS EPOPs_roaming,
        (SELECT COUNT(*) FROM api_queue_tbl) AS API_jobs_queued,
        (SELECT COUNT(*) FROM status_product_update_tbl WHERE status = 1) AS API_jobs_processing
    FROM antenna_tbl AN
    WHERE (@communicator_serial_number IS NULL AND AN.antenna_id = 1) OR AN.serialNumber = @communicator_serial_number
END
GO
-- Queues a multicast resync (cAction 4) on one communicator, or on every communicator when the serial number is ''.
CREATE PROCEDURE BounceAPI_InsertMutlicastRequest @application_id int, @serial_number nvarchar(30)
AS
BEGIN
    INSERT INTO bounce_manager_queue_tbl (antenna_id, application_id, rfVersion, cAction, priority)
    SELECT antenna_id, @application_id, rfVersion, 4, 300 FROM antenna_tbl
    WHERE antenna_id > 2 AND (serialNumber = @serial_number OR @serial_number = '')
END
GO
CREATE PROCEDURE BounceAPI_InsertSyncStormRequest @application_id int, @serial_number nvarchar(30)
AS
BEGIN
    INSERT INTO bounce_manager_queue_tbl (antenna_id, application_id, rfVersion, cAction, priority, params1)
    SELECT antenna_id, @application_id, rfVersion, 4, 300, 'SyncStorm' FROM antenna_tbl
    WHERE antenna_id > 2 AND (serialNumber = @serial_number OR @serial_number = '')
END
GO

-- Rows 001 reads but never writes.
INSERT INTO system_tbl (system_id, installation_name) VALUES (1, 'Bounce')
GO
INSERT INTO version_tbl (component, version) VALUES ('database', '1.0')
GO
INSERT INTO license_tbl (company_name, lkey, ltype, vtype) VALUES ('', '', 1, 0)
GO
INSERT INTO application_tbl (name) VALUES ('Bounce')
GO
-- Communicator templates: 1 for V3 EPOPs (SU000000380_USB), 2 for V2 EPOPs (SU000000242_CCGENERIC).
INSERT INTO antenna_tbl (serialNumber, name, rfVersion, updateChannel) VALUES ('SU000000380_USB', 'V3 template', 3, 1)
INSERT INTO antenna_tbl (serialNumber, name, rfVersion, updateChannel) VALUES ('SU000000242_CCGENERIC', 'V2 template', 2, 1)
GO
-- System image positions 1-22 (SystemInterface.InternalImagePosition); product images get ids from 23 on.
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
INSERT INTO api_image_tbl (ImageKey) VALUES (NULL)
GO
INSERT INTO display_retry_configuration_tbl VALUES (1, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
GO
INSERT INTO cAction_retry_configuration_tbl VALUES (0, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
INSERT INTO cAction_retry_configuration_tbl VALUES (11, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
INSERT INTO cAction_retry_configuration_tbl VALUES (14, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
INSERT INTO cAction_retry_configuration_tbl VALUES (16, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
INSERT INTO cAction_retry_configuration_tbl VALUES (17, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
INSERT INTO cAction_retry_configuration_tbl VALUES (19, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
INSERT INTO cAction_retry_configuration_tbl VALUES (20, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
INSERT INTO cAction_retry_configuration_tbl VALUES (21, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
INSERT INTO cAction_retry_configuration_tbl VALUES (22, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
INSERT INTO cAction_retry_configuration_tbl VALUES (23, 60, 3, 300, 3, 900, 3, 3600, 3, 86400, 1)
GO
