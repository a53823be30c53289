/*
 * Declares the operations that queue image updates for products and EPOPs, follow their progress,
 * and read ping and RfStats data. Calls that queue work return an
 * UpdateInterface.BounceUpdateRequest and hand back an int handle through ref. The status and
 * statistics methods take int parameters with the same handle names. Most methods are overload
 * families whose members add one parameter at a time.
 */
using System;
using System.Drawing;
using System.Collections.Generic;

namespace CALDEZO.Bounce
{
    public interface IUpdateInterface
    {
        /// <summary>
        /// The simplest overload: one bitmap, the product id, a tag and the ref handle, with no
        /// priority, page or force flag.
        /// </summary>
        UpdateInterface.BounceUpdateRequest UpdateProductImage(Bitmap update_image,
                                                                    string external_product_id,
                                                                    string update_tag, 
                                                                    ref int update_handle);

        /// <summary>
        /// Adds a BounceUpdatePriority. The later overloads keep the order image, product id,
        /// optional page, priority, tag, optional force_update, handle.
        /// </summary>
        UpdateInterface.BounceUpdateRequest UpdateProductImage(Bitmap update_image,
                                                                    string external_product_id,
                                                                    UpdateInterface.BounceUpdatePriority priority,
                                                                    string update_tag, 
                                                                    ref int update_handle);

        /// <summary>
        /// Takes a list of bitmaps instead of a single one, while still returning a single handle
        /// through ref.
        /// </summary>
        UpdateInterface.BounceUpdateRequest UpdateProductImage(List<Bitmap> update_images,
                                                                   string external_product_id,
                                                                   UpdateInterface.BounceUpdatePriority priority,
                                                                   string update_tag,
                                                                   ref int update_handle);

        /// <summary>
        /// Adds force_update, which sits between update_tag and update_handle in every overload
        /// that has it.
        /// </summary>
        UpdateInterface.BounceUpdateRequest UpdateProductImage(Bitmap update_image,
                                                                    string external_product_id,
                                                                    UpdateInterface.BounceUpdatePriority priority,
                                                                    string update_tag,
                                                                    bool force_update,
                                                                    ref int update_handle);

        /// <summary>
        /// Adds a target UpdateInterface.Page after the product id. Among the Bitmap-based update
        /// overloads, only this one and its list counterpart take a page.
        /// </summary>
        UpdateInterface.BounceUpdateRequest UpdateProductImage(Bitmap update_image,
                                                                    string external_product_id,
                                                                    UpdateInterface.Page page,
                                                                    UpdateInterface.BounceUpdatePriority priority,
                                                                    string update_tag,
                                                                    bool force_update,
                                                                    ref int update_handle);

        UpdateInterface.BounceUpdateRequest UpdateProductImage(List<Bitmap> update_images,
                                                                string external_product_id,
                                                                UpdateInterface.BounceUpdatePriority priority,
                                                                string update_tag,
                                                                bool force_update,
                                                                ref int update_handle);

        UpdateInterface.BounceUpdateRequest UpdateProductImage(List<Bitmap> update_images,
                                                                   string external_product_id,
                                                                   UpdateInterface.Page page,
                                                                   UpdateInterface.BounceUpdatePriority priority,
                                                                   string update_tag,
                                                                   bool force_update,
                                                                   ref int update_handle);

        /// <summary>
        /// DownloadProductImage has the same parameters, in the same order, as the paged and forced
        /// UpdateProductImage overloads, so a call can switch between them by changing only the
        /// method name.
        /// </summary>
        UpdateInterface.BounceUpdateRequest DownloadProductImage(Bitmap update_image,
                                                                    string external_product_id,
                                                                    UpdateInterface.Page page,
                                                                    UpdateInterface.BounceUpdatePriority priority,
                                                                    string update_tag,
                                                                    bool force_update,
                                                                    ref int update_handle);

        UpdateInterface.BounceUpdateRequest DownloadProductImage(List<Bitmap> update_images,
                                                                   string external_product_id,
                                                                   UpdateInterface.Page page,
                                                                   UpdateInterface.BounceUpdatePriority priority,
                                                                   string update_tag,
                                                                   bool force_update,
                                                                   ref int update_handle);

        /// <summary>
        /// Takes no image at all, only the product id, page, priority and tag, and still returns a
        /// handle through ref.
        /// </summary>
        UpdateInterface.BounceUpdateRequest DisplayProductImage(string external_product_id,
                                                                UpdateInterface.Page page,
                                                                UpdateInterface.BounceUpdatePriority priority,
                                                                string update_tag,
                                                                ref int update_handle);

        /// <summary>
        /// Names no product and returns no handle; page, priority and tag are its only inputs.
        /// </summary>
        UpdateInterface.BounceUpdateRequest DisplayProductImageBroadcast(UpdateInterface.Page page,
                                                                         UpdateInterface.BounceUpdatePriority priority,
                                                                         string update_tag);

        /// <summary>
        /// Identified only by the update_tag string that the queueing calls above accept.
        /// </summary>
        UpdateInterface.BounceUpdateRequest CancelBatch(string update_tag);

        /// <summary>
        /// These three overloads take UpdateInterface.BounceImageData in place of Bitmap, either as
        /// one value or as a list; the list form is also available with a page.
        /// </summary>
        UpdateInterface.BounceUpdateRequest UpdateProductImage(UpdateInterface.BounceImageData update_data,
                                                                   string external_product_id,
                                                                   UpdateInterface.BounceUpdatePriority priority,
                                                                   string update_tag,
                                                                   bool force_update,
                                                                   ref int update_handle);

        UpdateInterface.BounceUpdateRequest UpdateProductImage(List<UpdateInterface.BounceImageData> update_images,
                                                                   string external_product_id,
                                                                   UpdateInterface.BounceUpdatePriority priority,
                                                                   string update_tag,
                                                                   bool force_update,
                                                                   ref int update_handle);

        UpdateInterface.BounceUpdateRequest UpdateProductImage(List<UpdateInterface.BounceImageData> update_images,
                                                                   string external_product_id,
                                                                   UpdateInterface.Page page,
                                                                   UpdateInterface.BounceUpdatePriority priority,
                                                                   string update_tag,
                                                                   bool force_update,
                                                                   ref int update_handle);

        /// <summary>
        /// Returns a BounceUpdaterStatus for one handle, unlike the queueing calls, which return
        /// BounceUpdateRequest.
        /// </summary>
        UpdateInterface.BounceUpdaterStatus GetProductUpdateStatus(int update_handle);

        /// <summary>
        /// This method and the next two return void and deliver results only through the ref list,
        /// so they carry no status value of their own.
        /// </summary>
        void GetProductUpdateStatus(ref List<UpdateInterface.CurrentUpdateStatus> update_status);

        void GetCompletedProductUpdates(ref List<UpdateInterface.CurrentUpdateStatus> update_status);

        void GetCompletedUpdateInfo(int update_handle, ref List<UpdateInterface.EpopInfo> info_list);

        /// <summary>
        /// Keyed by external product id instead of a handle, and fills the same EpopInfo list type
        /// as GetCompletedUpdateInfo.
        /// </summary>
        void GetLastCompletedUpdateInfo(string external_product_id,ref List<UpdateInterface.EpopInfo> info_list);

        /// <summary>
        /// Takes and returns System.Boolean, which is the same type as bool.
        /// </summary>
        Boolean UpdatesBeingProcessed(Boolean any);

        /// <summary>
        /// Both methods take only an EPOP serial number, with no priority or handle.
        /// </summary>
        UpdateInterface.BounceUpdateRequest ForceEPOPToRefreshImage(string epop_serial_number);

        UpdateInterface.BounceUpdateRequest ForceEPOPToDisplayCurrentProductImage(string epop_serial_number);

        /// <summary>
        /// PingEpop returns its own ping_handle through ref; the second overload adds a byte mode
        /// between priority and the handle.
        /// </summary>
        UpdateInterface.BounceUpdateRequest PingEpop(string epop_serial_number,UpdateInterface.BounceUpdatePriority priority, ref int ping_handle);

        UpdateInterface.BounceUpdateRequest PingEpop(string epop_serial_number, UpdateInterface.BounceUpdatePriority priority, byte mode, ref int ping_handle);

        /// <summary>
        /// Ping state can be read by ping handle, or as the last result by serial number.
        /// GetLastEpopPingResult is overloaded on the ref type, BouncePingStatus or
        /// BouncePingResult.
        /// </summary>
        UpdateInterface.BounceUpdateRequest GetEpopPingStatus(int ping_handle, ref UpdateInterface.BouncePingStatus status);

        UpdateInterface.BounceUpdateRequest GetLastEpopPingResult(string epop_serial_number, ref UpdateInterface.BouncePingStatus status);

        UpdateInterface.BounceUpdateRequest GetLastEpopPingResult(string epop_serial_number, ref UpdateInterface.BouncePingResult result);

        /// <summary>
        /// Returns a single communicator-end record, while the next method fills a list of the same
        /// type for the same serial number.
        /// </summary>
        UpdateInterface.BounceUpdateRequest GetLastEpopRfStatsCommunicatorEnd(string epop_serial_number, ref UpdateInterface.EPOP_RfStatsCommunicatorEnd stats);

        UpdateInterface.BounceUpdateRequest GetEpopRfStatsCommunicatorEnd(string epop_serial_number, ref List<UpdateInterface.EPOP_RfStatsCommunicatorEnd> stats_list);

        /// <summary>
        /// The _FilterAuditID variants add an int audit_id to the serial number. The
        /// _FilterUpdateHandle variants drop the serial number and take only an update handle.
        /// </summary>
        UpdateInterface.BounceUpdateRequest GetEpopRfStatsCommunicatorEnd_FilterAuditID(string epop_serial_number, int audit_id, ref List<UpdateInterface.EPOP_RfStatsCommunicatorEnd> stats_list);

        UpdateInterface.BounceUpdateRequest GetEpopRfStatsCommunicatorEnd_FilterUpdateHandle(int update_handle, ref List<UpdateInterface.EPOP_RfStatsCommunicatorEnd> stats_list);

        /// <summary>
        /// The EPOP-end statistics mirror the communicator-end ones: a full list by serial number,
        /// then the audit id and update handle filters.
        /// </summary>
        UpdateInterface.BounceUpdateRequest GetEpopRfStatsEpopEnd(string epop_serial_number, ref List<UpdateInterface.EPOP_RfStatsEpopEnd> stats_list);

        UpdateInterface.BounceUpdateRequest GetEpopRfStatsEpopEnd_FilterAuditID(string epop_serial_number, int audit_id, ref List<UpdateInterface.EPOP_RfStatsEpopEnd> stats_list);

        UpdateInterface.BounceUpdateRequest GetEpopRfStatsEpopEnd_FilterUpdateHandle(int update_handle, ref List<UpdateInterface.EPOP_RfStatsEpopEnd> stats_list);

        /// <summary>
        /// Communicator statistics are keyed by communicator serial number and offer an audit id
        /// filter, but no update handle filter.
        /// </summary>
        UpdateInterface.BounceUpdateRequest GetCommunicatorRfStats(string communicator_serial_number, ref List<UpdateInterface.Communicator_RfStats> stats_list);

        UpdateInterface.BounceUpdateRequest GetCommunicatorRfStats_FilterAuditID(string communicator_serial_number, int audit_id, ref List<UpdateInterface.Communicator_RfStats> stats_list);

        /// <summary>
        /// Returns its handle as epop_update_handle, a parameter name that
        /// GetEpopDisplayCheckerBoardStatus also uses, and that method reports into a
        /// BounceMarkEpopSwapOutStatus.
        /// </summary>
        UpdateInterface.BounceUpdateRequest EpopDisplayCheckerBoard(string epop_serial_number, UpdateInterface.BounceUpdatePriority priority, ref int epop_update_handle);

        UpdateInterface.BounceUpdateRequest GetEpopDisplayCheckerBoardStatus(int epop_update_handle, ref UpdateInterface.BounceMarkEpopSwapOutStatus status);
    }
}
