/*
 * Builds, for one product and one page update, a map from each display type to the database image
 * id that should be shown. The constructor seeds every type with a default image index, validates
 * the incoming images, fetches the image keys already stored for that product and page, and files
 * each incoming key under its display type. LoadImages then compares the two key sets: if every
 * incoming key is already stored it inserts nothing and only reads the page's current image set
 * id, otherwise it reuses the ids of matched images and inserts the rest through a stored
 * procedure. The force and duplicate flags skip the stored-key lookup and so force inserts.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlClient;
using System.Data;
using System.Data.Common;
using System.Xml.Schema;
using System.Drawing;
using CALDEZO.BounceCommunicate;

namespace CALDEZO.Bounce
{
    class ProductImageCollection
    {
        //Database index of initial epop image data, 
        //used to fill epop return when not yet updated
        public const int epop400x160_NoImageAvailableIdx = 1;
        public const int epop320x240_NoImageAvailableIdx = 1;
        public const int epop640x240_NoImageAvailableIdx = 1;
        public const int epop224x90_NoImageAvailableIdx = 1;
        public const int epop240x96_NoImageAvailableIdx = 1;
        public const int epop480x360_NoImageAvailableIdx = 1;
        public const int epopSM_NoImageAvailableIdx = 1;

        public enum DisplayType
        {
            epopUnknown = 0,
            epop400x160,
            epop320x240,
            epop640x240,
            epop224x90,
            epop240x96,
            epop480x360,
            epopSM
        }

        /// <summary>
        /// Negative values are rejections; ImageOK needs at least one bitmap or segment image and
        /// no failing bitmap, and Unknown remains when neither kind was seen.
        /// </summary>
        internal enum ImageCheckRes
        {
            ImageFormatInvalid = -2,
            ImageSizeInvalid = -1,
            Unknown = 0,
            ImageOK = 1
        }

        private string _external_product_id;
        private int _product_id = -1;
        /// <summary>
        /// Stays -1 unless LoadImages takes the no-update path and GetCurrentProductImageSet finds
        /// the product row.
        /// </summary>
        private int _currentProductImageSet = -1;
        private bool _force_update;
        private bool _allow_duplicate_image_updates;
        private bool _page_displayed;
        private UpdateInterface.Page _page = UpdateInterface.Page.Unknown;

        /// <summary>
        /// Maps each display type to the database image id to use; every type starts at its
        /// NoImageAvailable index, so a type with no supplied image still resolves to a stored
        /// image.
        /// </summary>
        private SortedList<ProductImageCollection.DisplayType, int> images;
        private ImageCheckRes _images_valid;

        /// <summary>
        /// Key supplied with the incoming image for each display type, at most one per type because
        /// SortedList.Add rejects repeats.
        /// </summary>
        private SortedList<DisplayType, string> new_image_set_keys = new SortedList<DisplayType, string>();
        /// <summary>
        /// Image keys already stored for this product and page, each mapped to its image id; left
        /// empty when force or duplicate updates are requested.
        /// </summary>
        private SortedList<string, int> current_image_set_keys = new SortedList<string, int>();

        public ProductImageCollection(string external_product_id, int product_id, List<UpdateInterface.BounceImageInternal> update_Images, UpdateInterface.Page update_page, bool page_displayed, bool force_update, bool allow_duplicate_image_updates)
        {
            _external_product_id = external_product_id;
            _product_id = product_id;
            _force_update = force_update;
            _allow_duplicate_image_updates = allow_duplicate_image_updates;
            _page = update_page;
            _page_displayed = page_displayed;

            images = new SortedList<ProductImageCollection.DisplayType, int>();

            images.Add(DisplayType.epop320x240, epop320x240_NoImageAvailableIdx);
            images.Add(DisplayType.epop400x160, epop400x160_NoImageAvailableIdx);
            images.Add(DisplayType.epop640x240, epop640x240_NoImageAvailableIdx);
            images.Add(DisplayType.epop224x90, epop224x90_NoImageAvailableIdx);
            images.Add(DisplayType.epop240x96, epop240x96_NoImageAvailableIdx);
            images.Add(DisplayType.epop480x360, epop480x360_NoImageAvailableIdx);
            images.Add(DisplayType.epopSM, epopSM_NoImageAvailableIdx);

            // Construction does not stop on invalid images; the verdict is only exposed through
            // images_valid, and the key lookups below run regardless.
            _images_valid = ImagesValid(update_Images);

            //Determine the current image set keys, which will be compared
            //to the keys just sent to determine if we can update or not
            GetCurrentImageSetKeys();
            
            //Calculate a new image set key, to check if the images need be
            //updated
            CalculateNewImageSetKeys(update_Images);
        }

        public int CurrentProductImageSet
        {
            get { return _currentProductImageSet; }
        }

        /// <summary>
        /// All seven known types are seeded in the constructor, so this succeeds for them even
        /// before LoadImages; epopUnknown is not seeded and throws KeyNotFoundException unless
        /// LoadImages has assigned it.
        /// </summary>
        public int GetImageDatabaseIndex(ProductImageCollection.DisplayType display_type)
        {
            return images[display_type];
        }

        /// <summary>
        /// Bitmaps match on exact size in either orientation, e.g. width 240 and height 320 give
        /// epop320x240; any other bitmap size gives epopUnknown. Every non-bitmap type, segment
        /// images included, maps to epopSM without looking at the size.
        /// </summary>
        internal static ProductImageCollection.DisplayType DetermineEpopType(UpdateInterface.ImageType type, int width, int height)
        {
            DisplayType result = ProductImageCollection.DisplayType.epopUnknown;

            if (type == UpdateInterface.ImageType.BitmapImage)
            {
                if ((width == 320 && height == 240) || (width == 240 && height == 320))
                    result = ProductImageCollection.DisplayType.epop320x240;
                else if ((width == 400 && height == 160) || (width == 160 && height == 400))
                    result = ProductImageCollection.DisplayType.epop400x160;
                else if ((width == 640 && height == 240) || (width == 240 && height == 640))
                    result = ProductImageCollection.DisplayType.epop640x240;
                else if ((width == 224 && height == 90) || (width == 90 && height == 224))
                    result = ProductImageCollection.DisplayType.epop224x90;
                else if ((width == 240 && height == 96) || (width == 96 && height == 240))
                    result = ProductImageCollection.DisplayType.epop240x96;
                else if ((width == 480 && height == 360) || (width == 360 && height == 480))
                    result = ProductImageCollection.DisplayType.epop480x360;
            }
            else //small image
            {
                result = ProductImageCollection.DisplayType.epopSM;
            }

            return result;
        }
        /// <summary>
        /// Images are checked in list order and the first failing bitmap ends the loop. Format is
        /// tested before size, so a bitmap that is neither 1bpp nor a known size reports
        /// ImageFormatInvalid. An empty list, or one holding only other image types, returns
        /// Unknown.
        /// </summary>
        internal static ImageCheckRes ImagesValid(List<UpdateInterface.BounceImageInternal> update_images)
        {
            ImageCheckRes result = ImageCheckRes.Unknown;

            foreach (UpdateInterface.BounceImageInternal i in update_images)
            {
                if (i.type == UpdateInterface.ImageType.BitmapImage)
                {
                    //1BPP check
                    if (i.bmap_data.PixelFormat != System.Drawing.Imaging.PixelFormat.Format1bppIndexed)
                    {
                        result = ImageCheckRes.ImageFormatInvalid;
                        break;
                    }

                    //Correct Size check
                    if (ProductImageCollection.DetermineEpopType(i.type, i.width, i.height) == ProductImageCollection.DisplayType.epopUnknown)
                    {
                        result = ImageCheckRes.ImageSizeInvalid;
                        break;
                    }
                    
                    result = ImageCheckRes.ImageOK;
                }
                else if (i.type == UpdateInterface.ImageType.SegmentImage)
                {
                     result = ImageCheckRes.ImageOK;
                }
            }

            return result;
        }
        
        /// <summary>
        /// When force or duplicate updates are on, the stored keys are not fetched, the list stays
        /// empty and LoadImages later skips the comparison.
        /// </summary>
        private void GetCurrentImageSetKeys()
        {
            if (_force_update == true || _allow_duplicate_image_updates == true)
                return;

            DbCommand cmd = null;
            DbDataReader reader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                cmd.CommandText = "BounceAPICurrentPageProductImageKeys";

                cmd.Parameters.Add(db.AddParameter(cmd, "@product_id", DbType.Int32, _product_id));
                cmd.Parameters.Add(db.AddParameter(cmd, "@page", DbType.Int32, _page));
                cmd.Parameters.Add(db.AddParameter(cmd, "@displayed", DbType.Int32, _page_displayed));

                reader = cmd.ExecuteReader();

                // SortedList.Add throws on a repeated ImageKey; the catch below then ends the
                // read, leaving only the keys added before it.
                while (reader.Read())
                    current_image_set_keys.Add(reader["ImageKey"].ToString(), (int)reader["image_id"]);

            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetProductsCurrentImageKeys(): -> " + e.Message);
            }
            finally
            {
                if (reader != null)
                    reader.Close();

                if (db != null)
                    db.Close();
            }
        }

        /// <summary>
        /// Picks the column for the page: page_displayed_image_set takes precedence whenever
        /// _page_displayed is true, otherwise page1 to page6 by _page.
        /// </summary>
        private void GetCurrentProductImageSet()
        {
            DbCommand cmd = null;
            DbDataReader reader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                if (_page_displayed == true)
                    cmd.CommandText = "SELECT page_displayed_image_set FROM product_tbl WHERE product_id = @product_id";
                else if (_page == UpdateInterface.Page.One)
                    cmd.CommandText = "SELECT page1_image_set FROM product_tbl WHERE product_id = @product_id";
                else if (_page == UpdateInterface.Page.Two)
                    cmd.CommandText = "SELECT page2_image_set FROM product_tbl WHERE product_id = @product_id";
                else if (_page == UpdateInterface.Page.Three)
                    cmd.CommandText = "SELECT page3_image_set FROM product_tbl WHERE product_id = @product_id";
                else if (_page == UpdateInterface.Page.Four)
                    cmd.CommandText = "SELECT page4_image_set FROM product_tbl WHERE product_id = @product_id";
                else if (_page == UpdateInterface.Page.Five)
                    cmd.CommandText = "SELECT page5_image_set FROM product_tbl WHERE product_id = @product_id";
                else if (_page == UpdateInterface.Page.Six)
                    cmd.CommandText = "SELECT page6_image_set FROM product_tbl WHERE product_id = @product_id";
                else
                {
                    // An unrecognised page logs and returns before any query; finally still closes
                    // the connection, and _currentProductImageSet keeps its previous value.
                    Logger.Instance.appendError(string.Format("GetCurrentProductImageSet(): -> Unknown page = {0}", _page));
                    return;
                }

                cmd.Parameters.Add(db.AddParameter(cmd, "@product_id", DbType.Int32, _product_id));

                reader = cmd.ExecuteReader();

                // Only the first row is used; no row leaves the previous value.
                if (reader.Read())
                    _currentProductImageSet = (int)reader[0];
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetCurrentProductImageSet(): -> " + e.Message);
            }
            finally
            {
                if (reader != null)
                    reader.Close();

                if (db != null)
                    db.Close();
            }
        }

        /// <summary>
        /// Each image's key is filed under its display type. A second image of the same type makes
        /// Add throw, which is logged, and the first key is kept; two non-bitmap images both map to
        /// epopSM, so only the first one's key is recorded.
        /// </summary>
        private void CalculateNewImageSetKeys(List<UpdateInterface.BounceImageInternal> update_images)
        {
            foreach (UpdateInterface.BounceImageInternal iImage in update_images)
            {
                try
                {
                    //Grab the image type
                    DisplayType type = DetermineEpopType(iImage.type, iImage.width, iImage.height);

                    //Add this image key to the list of images that could
                    //possibly be displayed
                    new_image_set_keys.Add(type, iImage.key);
                }
                catch (Exception e)
                {
                    Logger.Instance.appendError("ImageSetDifferent()->" + e.Message);
                }
            }
        }


        /// <summary>
        /// Lists one line per entry in enum order, e.g. before any update the first line is "epop
        /// type = epop400x160 , database index = 1".
        /// </summary>
        public override string ToString()
        {
            StringBuilder str = new StringBuilder();
            foreach (DisplayType d in images.Keys)
            {
                str.AppendLine("epop type = " + d.ToString() + " , database index = " + images[d].ToString());
            }

            return str.ToString();
        }

        /// <summary>
        /// Verdict from ImagesValid, computed once in the constructor.
        /// </summary>
        public ImageCheckRes images_valid
        {
            get { return _images_valid; }
        }

        /// <summary>
        /// Fills images with the ids to show and reports the outcome. The comparison runs only when
        /// neither flag is set and both key lists are non-empty; otherwise every image whose
        /// current_image flag is not set goes to the insert loop.
        /// </summary>
        public UpdateInterface.BounceUpdateRequest LoadImages(List<UpdateInterface.BounceImageInternal> update_images)
        {
            UpdateInterface.BounceUpdateRequest result = UpdateInterface.BounceUpdateRequest.Undefined;

            if (_force_update == false && _allow_duplicate_image_updates == false)
            {
                if (new_image_set_keys != null &&
                    current_image_set_keys != null &&
                    new_image_set_keys.Count > 0 &&
                    current_image_set_keys.Count > 0)
                {
                    foreach (string key in current_image_set_keys.Keys)
                        System.Console.WriteLine("API: cur key = {0}", key);

                    int sameImgCount = 0;

                    //Check if the newly received image keys already exist in the system
                    foreach (string key in new_image_set_keys.Values)
                    {
                        // Matches are flagged on the image objects even when not every key
                        // matches, so after a partial match the loop below reuses those ids and
                        // inserts only the rest. E.g. with 3 new keys and 2 found, sameImgCount is
                        // 2, the early return is skipped, and one image is inserted.
                        if (current_image_set_keys.ContainsKey(key) == true)
                        {
                            //Set the current image flag, i.e. image already exists
                            UpdateInterface.BounceImageInternal.SetCurrentImageFlag(update_images, key, current_image_set_keys[key]);
                            sameImgCount++;
                        }
                    }

                    //If ALL the newly received image keys exist in the system, then
                    //do not update any of the images, just update the page
                    if (sameImgCount == new_image_set_keys.Count)
                    {
                        // Every key already exists, so nothing is inserted and images is not
                        // updated on this path; only the page's stored image set id is read for
                        // CurrentProductImageSet.
                        GetCurrentProductImageSet();

                        return UpdateInterface.BounceUpdateRequest.OkImageDisplayedNoUpdate;
                    }
                }
            }
            else
                Logger.Instance.appendInfo("Force update/duplicate image update has been specified");

            DisplayType type;
            
            //Update all the images
            //If the image doesn't currently exist, then insert the image
            foreach (UpdateInterface.BounceImageInternal iImage in update_images)
            {
                //Grab the image type
                type = DetermineEpopType(iImage.type, iImage.width, iImage.height);

                // Images flagged by SetCurrentImageFlag reuse the existing id with no database
                // call.
                if (iImage.current_image == true)
                {
                    images[type] = iImage.current_image_id;
                }
                else
                {
                    DbCommand cmd = null;
                    Database db = null;

                    try
                    {
                        // The key is the one recorded for this display type in
                        // CalculateNewImageSetKeys; a type with no entry throws
                        // KeyNotFoundException here, which the catch reports as
                        // FailedDatabaseAccess.
                        string key = new_image_set_keys[type];

                        db = new Database();
                        db.InitialiseDbConnection(ref cmd);

                        cmd.CommandType = System.Data.CommandType.StoredProcedure;
                        cmd.CommandText = "UpdateImages_BounceAPI";

                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_ImageData", DbType.Binary, iImage.byte_array_data));
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_ImageWidth", DbType.Int32, iImage.width));
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_ImageHeight", DbType.Int32, iImage.height));
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_dType", DbType.Int32, type));
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_Imagekey", DbType.String, 255, key));
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_ImageType", DbType.Int32, iImage.type));

                        // The procedure's scalar result is taken as the new image id. Only values
                        // above 10 are accepted; anything else is logged and leaves both images
                        // and result unchanged.
                        int insert_res = Convert.ToInt32(cmd.ExecuteScalar());

                        if (insert_res > 10)
                        {
                            images[type] = insert_res;
                            result = UpdateInterface.BounceUpdateRequest.OkGeneral;
                        }
                        else
                            Logger.Instance.appendError("InsertImage(): ERROR insert_res -> " + insert_res);
                    }
                    catch (Exception e)
                    {
                        // The loop continues after a failure, so the return value is set by the
                        // last insert that changed it. A later success turns FailedDatabaseAccess
                        // back into OkGeneral, and if no insert ran the return stays Undefined.
                        result = UpdateInterface.BounceUpdateRequest.FailedDatabaseAccess;
                        Logger.Instance.appendError("InsertImage(): ret  = " + result + " -> " + e.Message);
                    }
                    finally
                    {
                        // Errors while closing are swallowed, so they cannot replace the insert's
                        // result or stop the loop.
                        try
                        {
                            if (db != null)
                                db.Close();
                        }
                        catch
                        { }
                    }
                }
            }

            return result;
        }

    }
}
