/*
 * Declares the product and EPOP operations. Every method returns a ProductInterface.ProductRes
 * status and hands data back through ref parameters rather than return values. Several methods
 * come in pairs that differ only in how much detail the ref output carries.
 */
using System.Drawing;
using System.Collections.Generic;

namespace CALDEZO.Bounce
{
    public interface IProductInterface
    {
        ProductInterface.ProductRes AddProduct(string external_product_id,
                                              string description,
                                               string details);

        ProductInterface.ProductRes DeleteProduct(string external_product_id);

        ProductInterface.ProductRes GetAllProducts(ref List<ProductInterface.ProductDetails> product_list, bool only_with_epops);

        ProductInterface.ProductRes AddEpop(string epop_id);

        ProductInterface.ProductRes DeleteEpop(string epop_id);

        ProductInterface.ProductRes AssignEpop(string epop_id,
                                                    string external_product_id);

        /// <summary>
        /// Differs from the two-argument overload only by the ref update_handle, an int with the
        /// same name as the handle parameter used throughout the update interface.
        /// </summary>
        ProductInterface.ProductRes AssignEpop(string epop_id,
                                                    string external_product_id,
                                                    ref int update_handle);
        
        ProductInterface.ProductRes UnassignEpop(string epop_id);

        /// <summary>
        /// Overload pairs like this one fill the same ref list with either bare EPOP id strings or
        /// ProductInterface.EPOPInfo records; GetAllEpopsAssignedToProduct follows the same
        /// pattern.
        /// </summary>
        ProductInterface.ProductRes GetAllUnassignedEpops(ref List<string> uepop_list);

        ProductInterface.ProductRes GetAllUnassignedEpops(ref List<ProductInterface.EPOPInfo> uepop_list);

        ProductInterface.ProductRes GetAllEpopsAssignedToProduct(string external_product_id, ref List<string> epop_list);

        ProductInterface.ProductRes GetAllEpopsAssignedToProduct(string external_product_id, ref List<ProductInterface.EPOPInfo> epop_list);

        ProductInterface.ProductRes GetEpopsProduct(string epop_id, ref string external_product_id);

        /// <summary>
        /// GetEpopStatus and GetEpopType each have two overloads told apart only by the type of the
        /// ref argument, so the compiler picks one from the variable the caller passes.
        /// </summary>
        ProductInterface.ProductRes GetEpopStatus(string epop_id,
                                                        ref ProductInterface.EpopConfigurationState cstate);

        ProductInterface.ProductRes GetEpopStatus(string epop_id, ref ProductInterface.EPOPStatus status);

        /// <summary>
        /// The second overload adds an update_tag string, the same parameter the update interface's
        /// queueing calls and CancelBatch take.
        /// </summary>
        ProductInterface.ProductRes InvalidateProductPage(string external_product_id, UpdateInterface.Page page);

        ProductInterface.ProductRes InvalidateProductPage(string external_product_id, UpdateInterface.Page page, string update_tag);

        ProductInterface.ProductRes GetEpopType(string epop_id, ref ProductInterface.EPOPType type);

        ProductInterface.ProductRes GetEpopType(string epop_id, ref ProductInterface.EPOPProperties epop_properties);

        ProductInterface.ProductRes GetEpopImage(string epop_id,ref Bitmap image);

        ProductInterface.ProductRes GetDisplayedEpopImage(string epop_id, ref Bitmap image);

        ProductInterface.ProductRes GetProductImageSet(string external_product_id, ref List<ProductInterface.ProductImageSet> image_set);

        ProductInterface.ProductRes GetEpopFirmwareVersion(string epop_id, ref ProductInterface.EPOPFirmwareInfo firmware);

        /// <summary>
        /// Takes an EPOP serial number and gives back a communicator serial number through the ref
        /// string.
        /// </summary>
        ProductInterface.ProductRes GetEpopsLastSuccessfulServer(string epop_serial_number, ref string communicator_serial_number);

        ProductInterface.ProductRes GetAllEpopsThatRequireFirmwareUpgrading(ref List<string> epop_list);
    }
}
