/*
 * Accepts product image, display, ping and checkerboard requests from an API caller and turns them
 * into rows or stored-procedure calls in the update database, then reads status, per-EPOP results
 * and RF statistics back from the same tables. The UpdateProductImage and DownloadProductImage
 * overloads wrap their images in BounceImageInternal, set a page and a show flag in UpdateMode,
 * and pass everything to UpdateProductImageInternal, which checks the page limit, resolves the
 * product, validates images through ProductImageCollection and queues the update. The constructor
 * must run first: it parses the configuration mask, registers the application and loads system
 * settings into static fields that every instance then shares. Most database methods open their
 * own Database connection, close it in a finally block, store the exception text in the static
 * _last_sql_error and report failure as a result code instead of throwing.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Threading;
using System.Xml.Serialization;
using System.Diagnostics;
using System.IO;
using System.Data.Common;

using System.Drawing;
using System.Drawing.Imaging;
using System.Security.Cryptography;

using CALDEZO.BounceCommunicate.Constants;



namespace CALDEZO.Bounce
{
    /// <summary>
    /// Implements IUpdateInterface. Per instance it holds only the parent Bounce object and two
    /// automation flags; the application id, page limit, duplicate-image policy, SOAP flag and last
    /// error text are static, so every instance in the process reads and overwrites the same
    /// values.
    /// </summary>
    public class UpdateInterface : IUpdateInterface
    {
        /// <summary>
        /// Pairs the target page with whether the EPOP should show the image once it arrives. show
        /// false is the download-only mode used by DownloadProductImage; the value travels into
        /// queue rows as show_update 0 or 1. ToString exists so the struct reads well in log lines.
        /// </summary>
        internal struct UpdateMode
        {
            public bool show;
            public Page page;

            public override String ToString()
            {
                return String.Format("page = {0}, show = {1}", page, show);
            }
        }

        /// <summary>
        /// Declared size for every update_tag and batch string parameter. Ping and checkerboard
        /// handles are written into update_tag as the decimal text of a non-negative int, at most
        /// ten characters, so they fit.
        /// </summary>
        internal const int UpdateTagSize = 100;

        // ping parameter bits
        public const byte ping_timer_bit		= 1;
        /// <summary>
        /// Bits are ORed into the mode byte of the second PingEpop overload, one bit per reading;
        /// they are distinct powers of two, so each is tested on its own. Example: ping_timer_bit |
        /// ping_rfStats_bit is 9 and asks for the timer and RF statistics only.
        /// </summary>
        public const byte ping_temperature_bit	= 2;
        public const byte ping_battery_bit		= 4;
        public const byte ping_rfStats_bit		= 8;
        public const byte ping_num_updates_bit	= 16;

        /// <summary>
        /// Holds one incoming image in up to three forms: the Bitmap, its raw bytes, and a packed
        /// 1-bit pixel buffer. The hash key is computed from the pixel buffer, not from the file
        /// bytes, so two encodings of the same pixels hash alike, and a palette whose first entry
        /// is black is bit-inverted first so it compares equal to the matching image with the
        /// opposite palette. current_image and current_image_id are filled afterwards by
        /// SetCurrentImageFlag.
        /// </summary>
        internal class BounceImageInternal
        {
            public System.Drawing.Bitmap bmap_data;
            public byte[] byte_array_data;
            
            /// <summary>
            /// Packed pixel bytes that feed the hash. Only CalcBitmapTexture assigns it, so for a
            /// non-bitmap image type it stays null.
            /// </summary>
            byte[] key_data;
            
            public UpdateInterface.ImageType type;
            public int width;
            public int height;
            public string key;
            /// <summary>
            /// Set by SetCurrentImageFlag when this image's key matches the product's current
            /// image; current_image_id stays -1 until then.
            /// </summary>
            public bool current_image;
            public int current_image_id = -1;

            /// <summary>
            /// Keeps the caller's Bitmap by reference and a BMP-encoded copy of it as bytes; width,
            /// height and key all come from the Bitmap. The order matters: CalcBitmapTexture must
            /// fill key_data before CalculateImageKey hashes it. A null Bitmap throws on Save,
            /// which the public overloads turn into FailedInternalFault.
            /// </summary>
            public BounceImageInternal(UpdateInterface.ImageType image_type, System.Drawing.Bitmap image_data)
            {
                type = image_type;

                // copy the bitmap as a byte array
                using (MemoryStream ms = new MemoryStream())
                {
                    // Re-encoding as BMP gives a byte form of the image whatever format the Bitmap
                    // was originally loaded from.
                    image_data.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp);
                    byte_array_data = new byte[ms.Length];
                    ms.ToArray().CopyTo(byte_array_data, 0);
                    ms.Close();
                }
                
                bmap_data = image_data;

                width = bmap_data.Width;
                height = bmap_data.Height;

                // calcualte the data to send to epop minus header information
                CalcBitmapTexture(bmap_data);
                CalculateImageKey();
            }

            /// <summary>
            /// Copies the caller's array so later changes to it do not alter this object. Only
            /// BitmapImage bytes are decoded into a Bitmap and measured; any other type, such as
            /// SegmentImage, keeps width and height at -1 and never fills key_data.
            /// </summary>
            public BounceImageInternal(UpdateInterface.ImageType image_type, byte[] image_data)
            {
                type = image_type;

                // keep the data
                byte_array_data = new byte[image_data.Length];
                image_data.CopyTo(byte_array_data, 0);                

                if (image_type == UpdateInterface.ImageType.BitmapImage)
                {
                    // create a bitmap copy
                    using (MemoryStream ms = new MemoryStream(image_data))
                    {
                        // Bitmap.FromStream throws on bytes that are not a readable image; the
                        // exception leaves the constructor and the public overload reports
                        // FailedInternalFault.
                        bmap_data = (Bitmap)Bitmap.FromStream(ms);
                        width = bmap_data.Width;
                        height = bmap_data.Height;

                        // calcualte the data to send to epop minus header information
                        CalcBitmapTexture(bmap_data);
                    }
                }
                else
                {
                    width = -1;
                    height = -1;
                }
                // For non-bitmap data key_data is still null at this point, so the hash call
                // throws inside CalculateImageKey, which logs it and sets key to null; images of
                // that type therefore carry a null key.
                CalculateImageKey();
            }            

            /// <summary>
            /// Reads the pixels as 1 bit per pixel (8 pixels per byte) and copies only the first
            /// Width / 8 bytes of each row into key_data, stepping over the padding bytes that
            /// LockBits adds to round each row up to a multiple of four bytes. Example: a 400x160
            /// image has bytes_to_copy 50 and a stride of 52, so 50 bytes per row are copied and 2
            /// skipped, 8000 bytes in all. Any exception is logged and swallowed, leaving key_data
            /// as far as it got.
            /// </summary>
            private unsafe void CalcBitmapTexture(Bitmap bmap)            
            {

                int real_image_data_size = 0;

                try
                {
                    bool white_pallete = false;

                    // detect if the pallete has been inverted
                    ColorPalette pal = bmap_data.Palette;
                    System.Drawing.Color[] colors = pal.Entries;
                    // Entry 0 being black means the bit meaning is the reverse of a white-first
                    // palette, so every copied byte is bit-inverted below; an empty or missing
                    // palette is treated as not inverted.
                    if (colors != null && colors.Length > 0 && colors[0].ToArgb() == System.Drawing.Color.Black.ToArgb())
                    {
                        white_pallete = true;
                    }

                    // Lock the bitmap's bits.
                    BitmapData bmpData = bmap.LockBits(new Rectangle(0, 0, bmap.Width, bmap.Height), ImageLockMode.ReadOnly, PixelFormat.Format1bppIndexed);
                    IntPtr scan0 = bmpData.Scan0;
                    
                    int stride;
                    // A bottom-up bitmap reports a negative stride; the absolute value is the row
                    // length in bytes including padding and is what the pointer must advance per
                    // row.
                    stride = System.Math.Abs(bmpData.Stride);

                    // Integer division: a width that is not a multiple of 8 loses its last partial
                    // byte, for example a width of 300 gives 37 bytes per row and the final 4
                    // pixels of each row are not hashed.
                    int bytes_to_copy = bmap.Width / 8;

                    byte* ptr = (byte*)scan0.ToPointer();
                    
                    // If the image is displayed upside down.
                    bool bottom_up = false;
                    // A non-positive stride switches to the second loop, which moves the pointer
                    // backwards through memory instead of forwards.
                    if (bmpData.Stride <= 0)
                    {
                        // Calculate a pointer to the bottom of the graphic 
                        // data instead.
                        bottom_up = true;
                        ptr = ptr + stride - 1;
                    }

                    // A zero width or height gives a size of 0 and throws here; the catch below
                    // only logs it, so the object is still built, with key_data null and therefore
                    // a null key.
                    real_image_data_size = bmap.Height * bmap.Width;
                    if (real_image_data_size <= 0)
                    {
                        Logger.Instance.appendError(String.Format("CalcBitmapTexture() -> real_image_data_size out of range = {0}", real_image_data_size));
                        throw new ArgumentOutOfRangeException("real_image_data_size", String.Format("out of range {0}", real_image_data_size));
                    }

                    key_data = new byte[real_image_data_size];
                    // k counts only copied bytes, while ptr moves over every byte of the row
                    // including padding, so the two drift apart by (stride - bytes_to_copy) per
                    // row.
                    int k = 0;

                    if (bottom_up == false)
                    {
                        for (int y = 0; y < bmap.Height; y++)
                        {
                            for (int x = 0; x < stride; x++)
                            {
                                // Offsets at or past bytes_to_copy are row padding and are passed
                                // over without being copied.
                                if (x < bytes_to_copy)
                                {
                                    if (white_pallete)
                                    {
                                        key_data[k++] = (byte)~(*ptr);
                                    }
                                    else
                                    {
                                        key_data[k++] = (*ptr);
                                    }
                                }
                                ptr++;
                            }
                        }
                    }
                    else
                    {                        
                        for (int y = 0; y < bmap.Height; y++)
                        {
                            // Walks each row from its highest offset down to 0 and keeps the same
                            // x < bytes_to_copy filter, so only pixel bytes, not padding, are
                            // copied.
                            for (int x = stride - 1; x >= 0; x--)
                            {
                                if (x < bytes_to_copy)
                                {
                                    if (white_pallete)
                                    {
                                        key_data[k++] = (byte)~(*ptr);
                                    }
                                    else
                                    {
                                        key_data[k++] = (*ptr);
                                    }
                                }
                                ptr--;
                            }
                        }
                    }
                    bmap.UnlockBits(bmpData);                    
                }
                catch (Exception ex)
                {
                    // Failures are only logged; the caller is not told, and CalculateImageKey then
                    // hashes whatever key_data holds, or fails if it is still null.
                    Logger.Instance.appendError(String.Format("CalcBitmapTexture() -> {0}", ex.Message));
                }
            }

            /// <summary>
            /// Hashes key_data with SHA-512 and stores the 64-byte digest as an 88-character Base64
            /// string in key. When the hash cannot be computed the error is logged and key is set
            /// to null rather than left at an earlier value.
            /// </summary>
            private void CalculateImageKey()
            {
                string key_str = null;

                try
                {
                    SHA512Managed hashString = new SHA512Managed();
                    key_str = Convert.ToBase64String(hashString.ComputeHash(key_data));
                }
                catch (Exception ex)
                {
                    Logger.Instance.appendError(String.Format("CalculateImageKey Error -> {0}", ex.Message));
                }
                key = key_str;
            }

            /// <summary>
            /// Marks the first image in the list whose key equals current_key and records
            /// current_image_id on it; the break means later images with the same key stay
            /// unmarked. Flags already set on other images are not cleared, and nothing changes
            /// when no key matches. String equality is used, so a null current_key matches an image
            /// whose key is null.
            /// </summary>
            static public void SetCurrentImageFlag(List<BounceImageInternal> iis, string current_key, int current_image_id)
            {
                foreach (BounceImageInternal ii in iis)
                {
                    if (ii.key == current_key)
                    {
                        ii.current_image = true;
                        ii.current_image_id = current_image_id;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Chooses how BounceImageInternal treats the bytes: BitmapImage is decoded, measured and
        /// hashed, while SegmentImage is kept as raw bytes and, in the list-with-page
        /// UpdateProductImage overload, may only go to page One.
        /// </summary>
        public enum ImageType
        {
            Unknown = 0,
            BitmapImage = 1,
            SegmentImage
        };
        
        /// <summary>
        /// Caller-supplied image bytes tagged with their type; the byte-array BounceImageInternal
        /// constructor copies data, so the caller may reuse the array afterwards.
        /// </summary>
        public struct BounceImageData
        {
            public UpdateInterface.ImageType type;
            public byte[] data;
        }



        /// <summary>
        /// The integer value of each page is its page number, which matters because pages are
        /// compared numerically with MaxPagesSupported and written as integers into update rows.
        /// ConvertToPage turns database values 1 to 6 into these members and anything else into
        /// Unknown.
        /// </summary>
        public enum Page
        {
            Unknown = -1,
            undefined = 0,
            One = 1,
            Two = 2,
            Three = 3,
            Four = 4,
            Five = 5,
            Six = 6
        };

        /// <summary>
        /// GetEpopPingStatus casts the stored procedure's integer result straight to this enum, so
        /// the numbers must match the procedure's codes; an unlisted number still casts but has no
        /// name.
        /// </summary>
        public enum BouncePingStatus
        {
            Unknown = -4,                    // this should never occur
            InvalidPingHandle_PingCancelled = -2,    // handle was valid but allocated to a now cancelled job
            PingFailed = -1,                 // ping failed
            PingQueued = 0,
            PingInProgress = 1,
            PingSuccessful = 2
        }

        /// <summary>
        /// Filled by the second GetLastEpopPingResult overload. The nullable readings are null when
        /// the column was null or the ping failed.
        /// </summary>
        public struct BouncePingResult
        {
            public BouncePingStatus status;
            public string communicator;
            public float? timer;
            public float? temperature;
            public float? battery;
            public int? numberOfUpdates;
            /// <summary>
            /// Null when no statistics row joined to the ping, detected by a null
            /// missedSyncPackets.
            /// </summary>
            public EPOPStats? rf_stats;
            /// <summary>
            /// True when the communicator that answered the ping differs from the last successful
            /// server stored with it.
            /// </summary>
            public bool roamed;
        }

        /// <summary>
        /// RF figures reported by the EPOP for one ping, copied from the joined statistics columns.
        /// </summary>
        public struct EPOPStats
        {
            public int rssi;
            public int lqi;
            public int packetErrors;
            public int transFailure;
            public int missedSyncPackets;
            public int numberOfResyncs;
        }

        /// <summary>
        /// Statistics from the communicator side of an EPOP session. The counter members are
        /// unboxed with Int64 casts in the readers below, so the source columns must be non-null
        /// bigint; any other type throws and ends the read with FailedDatabaseAccess.
        /// </summary>
        public struct EPOP_RfStatsCommunicatorEnd
        {
            public System.DateTime time_stamp;
            public string antennaSerialNumber;
            public string displaySerialNumber;
            public int queue_id;
            public int audit_id;
            /// <summary>
            /// product_update_handle, update_retry_count and update_result come from the linked
            /// image update and are 0 when the statistics row has no such link.
            /// </summary>
            public int product_update_handle;
            public int update_retry_count;
            public int update_result;
            public long LQI;
            public long RSSI;
            public long sessionsOutstanding;
            public long packetErrors;
            public int sessionFail;
            public long averageWindowSize;
            public long retransReRequest;
            public long retransTimeout;
            public long wakeupFailures;
            public long sessionTime;
            public long invalidPacketCount;
            public long packetSuccess;
            public long lbtBackoff;
        }

        /// <summary>
        /// Statistics as reported by the EPOP itself. Every member is unboxed with an int cast, so
        /// each source column must be a non-null int.
        /// </summary>
        public struct EPOP_RfStatsEpopEnd
        {
            public System.DateTime time_stamp;
            public string antennaSerialNumber;
            public string displaySerialNumber;
            public int result;
            public int queue_id;
            public int audit_id;
            public int RSSI;
            public int LQI;
            public int packetErrors;
            public int transmissionFailures;
            public int missedSyncPackets;
            public int numberOfResyncs;
            public int numberOfUpdates;
        }

        /// <summary>
        /// Per-communicator statistics read from audit_antenna_get_ec_stats_tbl; counters are
        /// unboxed as Int64 and audit_id as int.
        /// </summary>
        public struct Communicator_RfStats
        {
            public System.DateTime time_stamp;
            public int audit_id;
            public string antennaSerialNumber;
            public long RSSI;
            public long commandsQueued;
            public long averageWindowSize;
            public long retransReRequest;
            public long retransTimeout;
            public long wakeupFailures;
            public long lbtBackoff;
            public long invalidPacketCount;
        }



        /// <summary>
        /// GetEpopDisplayCheckerBoardStatus casts the procedure's integer result to this enum, so
        /// the values must match the procedure's codes.
        /// </summary>
        public enum BounceMarkEpopSwapOutStatus
        {
            Unknown = -4,                    // this should never occur
            InvalidJobHandle_JobCancelled = -2,    // handle was valid but allocated to a now cancelled job
            SwapOutImageFailed = -1,                 // job failed
            SwapOutImageQueued = 0,
            SwapOutImageInProgress = 1,
            SwapOutImageSuccessful = 2
        }

        /// <summary>
        /// Shared result type for requests: negative values are failures, 0 means no outcome was
        /// set, positive values are successes. Several methods return Undefined when their path
        /// neither succeeds nor throws, so 0 is neither success nor failure.
        /// </summary>
        public enum BounceUpdateRequest
        {
            FailedPageNotSupportedBySystem       = -15,
            FailedSegmentDisplayOnlySupportsPage1= -14,
            FailedEpopNotAssignedToAProduct      = -13,
            FailedProductHasNoValidImage         = -12,
            FailedEpopHasNoValidImage            = -11,
            FailedPageHasBeenInvalidated         = -10,
            FailedInvalidImageSize               = -9,
            FailedInvalidImageFormat             = -8,
            FailedInternalFault                  = -7,
            FailedInvalidEpop                    = -6,
            FailedDatabaseAccess                 = -5,
            FailedNoEpopsToAssign                = -4,
            FailedProductHasNoEpops              = -3,
            FailedToLoadImage                    = -2,
            FailedProductNotInDatabase           = -1,
            Undefined                            = 0,
            OkGeneral                            = 1,
            OkUpdateQueued                       = 2,
            /// <summary>
            /// The suffixes are set by InsertProductUpdateRequest: _EAA when an EPOP was assigned
            /// automatically during this request, _APC_EAA when the product was also created
            /// automatically.
            /// </summary>
            OkUpdateQueued_EAA                   = 3,
            OkUpdateQueued_APC_EAA               = 4,
            /// <summary>
            /// An image set was stored for the product but no update for EPOPs was queued.
            /// </summary>
            OkImageStoredNoUpdate                = 5,
            /// <summary>
            /// Every image matched the current set and no EPOP needed it, so nothing was written.
            /// </summary>
            OkImageDisplayedNoUpdate             = 6,
            /// <summary>
            /// The images matched the current set but some EPOP still needed it, so a new update
            /// row was added that reuses the existing image set.
            /// </summary>
            OkImageDisplayedIntelligentUpdate    = 7
        };

        /// <summary>
        /// Written as integers into queue and update rows; HighPriority has the largest number.
        /// </summary>
        public enum BounceUpdatePriority
        {
            LowPriority = 100,
            MediumPriority = 200,
            HighPriority = 300
        }

        /// <summary>
        /// The GetProductUpdateStatus methods translate database codes into this enum; -1 and -2
        /// both become UpdateFailed, and none of the mappings in this class produce PendingAbort.
        /// </summary>
        public enum BounceUpdaterStatus
        {
            InternalFault = -5,			// general system fault
            Unknown = -4,				// this should never occur
            UpdateCancelled = -3,		// job was cancelled
            InvalidUpdateHandle = -2,	// handle was valid but allocated to a now cancelled job
            UpdateFailed = -1,			// job failed
            UpdateQueued = 0,
            UpdateInProgress = 1,
            UpdateSuccessful = 2,
            PendingAbort = 3			// job is being cancelled
        };

        /// <summary>
        /// Failure codes the Bounce server writes to display_tbl.lastFailedReason and to the
        /// batch views' failure_reason when an EPOP update completes without success.
        /// </summary>
        internal enum WGUEAction
        {
            completeInvalidImage = 1,
            completePageNotSupported = 2,
            completePageNotSupportedByEpopFirmware = 3,
            completeBatteryError = 4,
            completeTempSensorError = 5,
            completeNoLut = 6,
            completeLowBattery = 7,
            completeExpiredLut = 8,
            completeCommunicationError = 9
        };

        /// <summary>
        /// Built from display_tbl columns: lastUpdate 1 gives UpdateSuccessful, otherwise the
        /// WGUEAction code in lastFailedReason picks the failure value and Unknown covers codes
        /// outside that list.
        /// </summary>
        public enum CompletedUpdateResult
        {
            UpdateFailed_InvalidImage = -8,
            UpdateFailed_PageNotSupported = -7,
            UpdateFailed_InvalidEPOPFirmware = -6,
            UpdateFailed_InternalFault = -5,
            UpdateFailed_EpopNotConfigured = -4,
            UpdateFailed_EpopLowBattery = -3,
            UpdateFailed_EpopNoLUT = -2,
            UpdateFailed_RFCommsFailure = -1,
            Unknown = 0,
            UpdateSuccessful = 1
        };


        /// <summary>
        /// ConvertBatteryVoltage yields Good, Poor or Unknown from a voltage; Replace is only set
        /// when a failed update carries the low-battery code.
        /// </summary>
        public enum EpopBatteryHealth
        {
            Replace = -2,
            Poor = -1,
            Unknown = 0,
            Good = 1
        };

        public enum UpdateGroupRequest
        {
            RequestFailed = -1,
            Undefined = 0,
            OkRequestQueued = 1,
            OkRequestCompleted = 2
        }

        /// <summary>
        /// Result of ProductExists. Only OK_Existed and OK_Created let an image update proceed;
        /// ShowProductImageInternal accepts OK_Existed alone because it never asks for creation.
        /// </summary>
        internal enum ProductExistsResult
        {
            Failed_NotCreated = -2,
            Failed_NotFound = -1,
            Undefined = 0,
            OK_Existed = 1,
            OK_Created = 2
        }
        
        /*---------------------------------------------------------------------------*/

        public enum JobStatus
        {
            /// <summary>
            /// The batch views report status 0 for completed and 1 for in progress, the reverse of
            /// these numbers, so the batch readers map them with explicit switches instead of
            /// casting.
            /// </summary>
            Unknown = 0,
            InProgress = 1,
            Completed = 2
        }

        /// <summary>
        /// In Product_Batch_Status_vw a failure_reason of -2 maps to Failed and -1 to Partial; a
        /// null failure_reason on a completed row is Success.
        /// </summary>
        public enum ProductJobResult
        {
            Failed = -2,
            Partial = -1,
            Unknown = 0,
            Success = 1
        }

        /// <summary>
        /// Derived from cAction and show_update by GetProductJobType, or from the batch views'
        /// action codes 1, 2 and 3; these enum values (0 to 2) are not the view codes, so every
        /// source is mapped explicitly.
        /// </summary>
        public enum JobType
        {
            Unknown = -1,
            UpdateProductImage = 0,
            DownloadProductImage = 1,
            DisplayProductImage = 2
        }


        public enum BatchRes
        {
            Failed = -1,
            Undefined = 0,
            Success = 1
        }

        /// <summary>
        /// One row of Product_Batch_Status_vw for the requested batch; page is kept as the raw
        /// integer, not converted to Page.
        /// </summary>
        public struct ProductBatchInfo
        {
            public string external_product_id;
            public string batch_id;
            public JobStatus status;
            public ProductJobResult result;
            public System.DateTime completed_time;
            public JobType action;
            public int page;
        };

        /// <summary>
        /// Per-EPOP row of EPOP_Batch_Status_vw; result uses the same WGUEAction mapping as the
        /// completed-update readers but carries no failure text.
        /// </summary>
        public struct EPOPBatchInfo
        {
            public string epop_id;
            public string external_product_id;
            public string batch_id;
            public JobStatus status;
            public CompletedUpdateResult result;
            public System.DateTime completed_time;
            public JobType action;
            public int page;
        };

        /// <summary>
        /// One row of status_product_update_tbl for this application, produced by the list overload
        /// of GetProductUpdateStatus and by GetCompletedProductUpdates.
        /// </summary>
        public struct CurrentUpdateStatus
        {
            public int update_handle;
            public string update_tag;
            public string external_product_id;
            public BounceUpdaterStatus update_status;
            public JobType job_type;
            public Page page;
        };

        /// <summary>
        /// Per-EPOP outcome of an update, filled by GetCompletedUpdateInfo and
        /// GetLastCompletedUpdateInfo. temperature is -999 when no reading is available, and the
        /// failure fields only carry meaning when update_result is not UpdateSuccessful.
        /// </summary>
        public struct EpopInfo
        {
            public string epop_id;
            public string assigned_product_id;
            public string update_tag;
            public CompletedUpdateResult update_result;
            public int retries;
            public int temperature;                 // degrees Celcius
            public string battery_status;          // Good or Low
            public EpopBatteryHealth battery_health; // -2 replace, -1 =poor(need replacing soon), 0 = unknown 1 = good
            public string failed_reason;
            public int rssi;                        // Level in dB
            public Page page;                       // Page displayed
            public JobType job_type;                // Type of update displayed
            public DateTime update_completion_time;        // Sever Local time
            public string last_successful_server;   // if update failed logs the serial number of the last known server
        }; 


        /*---------------------------------------------------------------------------*/


        internal static int ApplicationId = 1;


        /// <summary>
        /// Static settings shared by every instance: GetSystemSettings overwrites both from
        /// system_tbl, and the constructor may lower MaxPagesSupported to the license limit. Before
        /// that runs, duplicate updates are allowed and pages up to 3 are accepted.
        /// </summary>
        internal static bool SystemAllowDuplicateImageUpdates = true;
        internal static int MaxPagesSupported = 3;

        /// <summary>
        /// Text of the most recent database exception from any instance. It is overwritten on each
        /// failure and never cleared, so after a successful call it may still describe an older
        /// failure.
        /// </summary>
        private static string _last_sql_error = "";

        public static string last_sql_error
        {
            get
            {
                return _last_sql_error;
            }
        }

        /// <summary>
        /// Static, and ParseConfiguration only ever sets it to true, so once any instance is built
        /// with the top configuration bit, soapAPIInstance reads true for every instance.
        /// </summary>
        private static bool SoapAPIInstance = false;

        internal static bool soapAPIInstance
        {
            get
            {
                return SoapAPIInstance;
            }
        }
        

        /// <summary>
        /// Set from the configuration mask. It lets ProductExists create unknown products, and lets
        /// InsertProductUpdateRequest store an image set for a product that has no configured
        /// EPOPs.
        /// </summary>
        private bool AutoProductCreation;
        internal bool autoProductCreationMode
        {
            get
            {
                return AutoProductCreation;
            }
        }

        /// <summary>
        /// Set from the configuration mask. When on, InsertProductUpdateRequest tries to assign one
        /// unassigned display to a product that has no configured EPOPs before queuing the update.
        /// </summary>
        private bool AutoEpopAssigment;
        internal bool autoEpopAssignmentMode
        {
            get
            {
                return AutoEpopAssigment;
            }
        }


        /// <summary>
        /// Parent object; this class uses it only through productInterface.EpopExists in the ping
        /// and checkerboard requests.
        /// </summary>
        private Bounce buapi;

        /// <summary>
        /// Database page numbers 1 to 6 become the matching Page; 0, negatives and values above 6
        /// all become Unknown rather than undefined.
        /// </summary>
        internal Page ConvertToPage(int page)
        {
            Page p = Page.Unknown;
            switch (page)
            {
                case 1: p = Page.One; break;
                case 2: p = Page.Two; break;
                case 3: p = Page.Three; break;
                case 4: p = Page.Four; break;
                case 5: p = Page.Five; break;
                case 6: p = Page.Six; break;
            }
            return p;
        }

        /// <summary>
        /// Only EpopAPIImageUpdate and EpopDisplayImage map to a job type. For EpopAPIImageUpdate,
        /// show_update 1 means the image was displayed, and any other value means it was only
        /// downloaded.
        /// </summary>
        internal JobType GetProductJobType(int cAction, int show_update)
        {
            JobType job = JobType.Unknown;

            switch (cAction)
            {
                case (int)SystemInterface.InternalcActions.EpopAPIImageUpdate:
                    {
                        if (show_update == 1)
                        {
                            job = JobType.UpdateProductImage;
                        }
                        else
                        {
                            job = JobType.DownloadProductImage;
                        }
                    }
                    break;
                case (int)SystemInterface.InternalcActions.EpopDisplayImage:
                    {
                        job = JobType.DisplayProductImage;
                    }
                    break;
                default:
                    {
                        job = JobType.Unknown;
                    }
                    break;
            }

            return job;
        }

        /// <summary>
        /// Order matters: the configuration flags are set first, RegisterApplication then sets the
        /// static ApplicationId that every later query filters or tags with, and GetSystemSettings
        /// loads MaxPagesSupported before it is compared with the license. A null or empty
        /// application_name skips registration and leaves ApplicationId at its current value, 1 if
        /// nothing has changed it.
        /// </summary>
        public UpdateInterface(string application_name, uint configuration, Bounce parent)
        {
            buapi = parent;

            ParseConfiguration(configuration);

            if (application_name != null && application_name.Length > 0)
            {
                RegisterApplication(application_name);
            }

            GetSystemSettings();

            // Example: if system_tbl allows 4 pages and the license allows 2, a warning is logged,
            // an alert row is inserted and MaxPagesSupported becomes 2 for every instance; a
            // license allowing more than the table changes nothing. The alert is inserted again on
            // each construction while the mismatch stays.
            if ((int)MaxPagesSupported > License.MaxSupportedPages)
            {
                // tell the logger
                Logger.Instance.appendWarn(String.Format("Maximum pages supported is limited by the license key to {0}", License.MaxSupportedPages));
                
                // tell the database
                AlertDefinitions.AlertType atype = AlertDefinitions.AlertType.LicenseDoesNotSupportPage;
                AlertDefinitions.AlertLevel alevel = AlertDefinitions.AlertLevel.Warning;
                string adesc = String.Format("Pages up to and including {0} are supported by the license key", License.MaxSupportedPages);
                string amessage = "SYS_ALERT_LICENSE_DOES_NOT_SUPPORT_PAGE_USE";
                string[] amessageArgs = { License.MaxSupportedPages.ToString() };
                Alerts.InsertAlert(atype, alevel, adesc, null, amessage, amessageArgs);

                // don't except more pages than license key would allow
                MaxPagesSupported = License.MaxSupportedPages;
            }
        }

        /// <summary>
        /// Each automation flag is set only when every bit of its mask is present in config, and
        /// nothing is ever reset to false, so calling this again can only add flags. A
        /// configuration with bit 31 (0x80000000) set also marks the process as a SOAP instance.
        /// </summary>
        private void ParseConfiguration(uint config)
        {
            Logger.Instance.appendInfo("ParseConfiguration(): config = " + String.Format("0x{0:X}", config));

            if ((config & Bounce.AutoProductCreationMask) == Bounce.AutoProductCreationMask)
            {
                AutoProductCreation = true;
            }
            if ((config & Bounce.AutoEpopAssignmentMask) == Bounce.AutoEpopAssignmentMask)
            {
                AutoEpopAssigment = true;
            }

            if ((config & 0x80000000u) == 0x80000000u)
            {
                SoapAPIInstance = true;
                Logger.Instance.appendInfo("ParseConfiguration(): SOAP registration");
            }
        }

        /// <summary>
        /// Simplest form: one bitmap shown on page One at LowPriority, force_update off and no
        /// template. The overloads below follow the same pattern of wrapping images, replacing a
        /// null update_tag with an empty string and turning any exception, such as a null image,
        /// into FailedInternalFault.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            System.Drawing.Bitmap update_image,
            string external_product_id,
            string update_tag,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = Page.One;
                update_mode.show = true;

                BounceUpdatePriority priority = BounceUpdatePriority.LowPriority;

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                // Hashing of the image happens here, in the BounceImageInternal constructor,
                // before any database work.
                bilist.Add(new BounceImageInternal(ImageType.BitmapImage, update_image));

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,                    
                    priority,
                    update_mode,
                    update_tag,
                    false,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// As the first overload, but the caller chooses the priority.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            System.Drawing.Bitmap update_image,
            string external_product_id,
            BounceUpdatePriority priority,
            string update_tag,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = Page.One;
                update_mode.show = true;                

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                bilist.Add(new BounceImageInternal(ImageType.BitmapImage, update_image));

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    false,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// Adds force_update, which is handed through to the ProductImageCollection check together
        /// with the system duplicate setting.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            System.Drawing.Bitmap update_image,
            string external_product_id,
            BounceUpdatePriority priority,
            string update_tag,
            bool force_update,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = Page.One;
                update_mode.show = true;


                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                bilist.Add(new BounceImageInternal(ImageType.BitmapImage, update_image));

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// Raw bytes with their type, sent to page One. Non-bitmap types pass through here without
        /// the segment-page check, which is only needed when a page other than One can be chosen.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            BounceImageData update_data,
            string external_product_id,
            BounceUpdatePriority priority,
            string update_tag,
            bool force_update,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = Page.One;
                update_mode.show = true;

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                bilist.Add(new BounceImageInternal(update_data.type, update_data.data));

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// Single bitmap on a caller-chosen page; a page above MaxPagesSupported is rejected later
        /// in UpdateProductImageInternal with an alert.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            System.Drawing.Bitmap update_image,
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,
            bool force_update,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page =  page;
                update_mode.show = true;                

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                bilist.Add(new BounceImageInternal(ImageType.BitmapImage, update_image));

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// Several bitmaps in one request, wrapped in the order given. A null list throws inside
        /// the try and returns FailedInternalFault; an empty list is passed on unchanged.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            List<System.Drawing.Bitmap> update_images,
            string external_product_id,
            BounceUpdatePriority priority,
            string update_tag,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = Page.One;
                update_mode.show = true;

                if (update_tag == null)
                {
                    update_tag = "";
                }

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                foreach (System.Drawing.Bitmap bmap in update_images)
                {
                    bilist.Add(new BounceImageInternal(ImageType.BitmapImage, bmap));
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    false,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// As the list overload above, with force_update chosen by the caller.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            List<System.Drawing.Bitmap> update_images,
            string external_product_id,
            BounceUpdatePriority priority,
            string update_tag,
            bool force_update,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = Page.One;
                update_mode.show = true;

                if (update_tag == null)
                {
                    update_tag = "";
                }

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                foreach (System.Drawing.Bitmap bmap in update_images)
                {
                    bilist.Add(new BounceImageInternal(ImageType.BitmapImage, bmap));
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// List of typed byte images for page One; each item's bytes are copied and, for bitmaps,
        /// hashed during wrapping.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            List<BounceImageData> update_images,
            string external_product_id,
            BounceUpdatePriority priority,
            string update_tag,
            bool force_update,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = Page.One;
                update_mode.show = true;

                if (update_tag == null)
                {
                    update_tag = "";
                }

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                foreach (BounceImageData ii in update_images)
                {
                    bilist.Add(new BounceImageInternal(ii.type, ii.data));
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// List of bitmaps on a caller-chosen page.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            List<System.Drawing.Bitmap> update_images,
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,
            bool force_update,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = page;
                update_mode.show = true;                

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                foreach (System.Drawing.Bitmap bmap in update_images)
                {
                    bilist.Add(new BounceImageInternal(ImageType.BitmapImage, bmap));
                }

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        public BounceUpdateRequest UpdateProductImage(
            List<BounceImageData> update_images,
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,
            bool force_update,
            ref int update_handle)
        {
            try
            {
                // a segment will only display in page 1
                bool segments = false;

                // This overload is the only one that checks segment images: if any item is
                // SegmentImage and the page is not One, it returns
                // FailedSegmentDisplayOnlySupportsPage1 without touching the database, though all
                // images have already been wrapped by then.
                UpdateMode update_mode;
                update_mode.page = page;
                update_mode.show = true;
                
                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                foreach (BounceImageData ii in update_images)
                {
                    bilist.Add(new BounceImageInternal(ii.type, ii.data));
                    if (ii.type == ImageType.SegmentImage)
                    {
                        segments = true;
                    }
                }
                if (update_tag == null)
                {
                    update_tag = "";
                }

                if (segments)
                {
                    if (update_mode.page != Page.One)
                    {
                        return BounceUpdateRequest.FailedSegmentDisplayOnlySupportsPage1;
                    }
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }


        /// <summary>
        /// Adds dr_template_name, stored with the image set and the update row; a null name becomes
        /// an empty string inside InsertProductUpdateRequest.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            List<System.Drawing.Bitmap> update_images, 
            string external_product_id, 
            BounceUpdatePriority priority,
            string update_tag,            
            bool force_update,            
            string dr_template_name,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = Page.One;
                update_mode.show = true;
                
                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                foreach (System.Drawing.Bitmap bmap in update_images)
                {
                    bilist.Add(new BounceImageInternal(ImageType.BitmapImage, bmap));
                }

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,                    
                    dr_template_name,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// List of bitmaps on a chosen page with a template name.
        /// </summary>
        public BounceUpdateRequest UpdateProductImage(
            List<System.Drawing.Bitmap> update_images, 
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,            
            bool force_update,            
            string dr_template_name,
            ref int update_handle)
        {
            try
            {
                UpdateMode update_mode;
                update_mode.page = page;
                update_mode.show = true;
                
                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                foreach (System.Drawing.Bitmap bmap in update_images)
                {
                    bilist.Add(new BounceImageInternal(ImageType.BitmapImage, bmap));
                }

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    dr_template_name,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }




        /// <summary>
        /// Same path as UpdateProductImage but show is false, so the image is sent to the page
        /// without being displayed; GetProductJobType later reports such updates as
        /// DownloadProductImage because show_update is not 1.
        /// </summary>
        public BounceUpdateRequest DownloadProductImage(
            System.Drawing.Bitmap update_image,
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,
            bool force_update,
            ref int update_handle)
        {
            try
            {                
                UpdateMode update_mode;
                update_mode.page = page;
                update_mode.show = false;
                
                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                bilist.Add(new BounceImageInternal(ImageType.BitmapImage, update_image));

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("DownloadProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// Download-only form for several bitmaps on one page.
        /// </summary>
        public BounceUpdateRequest DownloadProductImage(
            List<System.Drawing.Bitmap> update_images,
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,            
            bool force_update,            
            ref int update_handle)
        {
            try
            {                                
                UpdateMode update_mode;
                update_mode.page = page;
                update_mode.show = false;

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                foreach (System.Drawing.Bitmap bmap in update_images)
                {
                    bilist.Add(new BounceImageInternal(ImageType.BitmapImage, bmap));
                }

                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    null,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("DownloadProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// Download-only single bitmap with a template name.
        /// </summary>
        public BounceUpdateRequest DownloadProductImage(
            System.Drawing.Bitmap update_image,
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,            
            bool force_update,            
            string dr_template_name,
            ref int update_handle)
        {
            try
            {                
                UpdateMode update_mode;
                update_mode.page = page;
                update_mode.show = false;

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                bilist.Add(new BounceImageInternal(ImageType.BitmapImage, update_image));
                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    dr_template_name,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("DownloadProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// Download-only list of bitmaps with a template name.
        /// </summary>
        public BounceUpdateRequest DownloadProductImage(
            List<System.Drawing.Bitmap> update_images,
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,            
            bool force_update,            
            string dr_template_name,
            ref int update_handle)
        {
            try
            {                                
                UpdateMode update_mode;
                update_mode.page = page;
                update_mode.show = false;

                List<BounceImageInternal> bilist = new List<BounceImageInternal>();
                foreach (System.Drawing.Bitmap bmap in update_images)
                {
                    bilist.Add(new BounceImageInternal(ImageType.BitmapImage, bmap));
                }
                if (update_tag == null)
                {
                    update_tag = "";
                }

                return UpdateProductImageInternal(
                    bilist,
                    external_product_id,
                    priority,
                    update_mode,
                    update_tag,
                    force_update,
                    dr_template_name,
                    ref update_handle);
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("DownloadProductImage(): {0}", ex.Message));
                return BounceUpdateRequest.FailedInternalFault;
            }
        }

        /// <summary>
        /// Asks the EPOPs of an existing product to show an image set already stored on a page; no
        /// image data is sent. The product must already exist, have assigned EPOPs and have a valid
        /// image set on that page.
        /// </summary>
        public BounceUpdateRequest DisplayProductImage(
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,
            ref int update_handle)
        {
            if (update_tag == null)
            {
                update_tag = "";
            }
            return ShowProductImageInternal(external_product_id, page, priority, update_tag, ref update_handle);
        }


        /// <summary>
        /// Queues a single group request for the page instead of a per-product update. No handle is
        /// produced, so progress cannot be polled through GetProductUpdateStatus.
        /// </summary>
        public BounceUpdateRequest DisplayProductImageBroadcast(
            Page page,
            BounceUpdatePriority priority,
            string update_tag)
        {
            if (update_tag == null)
            {
                update_tag = "";
            }
            return RequestGroupUpdate(page, priority, update_tag);
        }




        /// <summary>
        /// Looks the handle up in status_product_update_tbl first; when there is no row there it
        /// counts rows in api_queue_tbl, so a request that is still waiting reads as UpdateQueued.
        /// A handle found in neither table gives InvalidUpdateHandle, and a database exception
        /// gives InternalFault with the message in last_sql_error.
        /// </summary>
        public BounceUpdaterStatus GetProductUpdateStatus(int update_handle)
        {
            BounceUpdaterStatus bu_status = BounceUpdaterStatus.InvalidUpdateHandle;

            try
            {
                DbCommand cmd = null;
                Database db = null;
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);

                    cmd.CommandText = "SELECT status FROM status_product_update_tbl WHERE api_product_update_id=@p_update_handle";
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_handle", DbType.Int32, update_handle));

                    // ExecuteScalar returns null when no row matches, which the nullable cast
                    // keeps as no value and sends to the queue check.
                    int? status = (int?)cmd.ExecuteScalar();
                    if (!status.HasValue)
                    {
                        // check the pending queue
                        if (db != null) db.Close();
                        // The first connection is closed and the same Database object is
                        // reinitialised for the second query.
                        db.InitialiseDbConnection(ref cmd);
                        cmd.CommandText = "SELECT COUNT(api_product_update_id) FROM api_queue_tbl WHERE api_product_update_id=@p_update_handle";
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_update_handle", DbType.Int32, update_handle));

                        // A COUNT of 0 converts to false and any positive count to true.
                        Boolean bqueued = Convert.ToBoolean(cmd.ExecuteScalar());
                        if (bqueued)
                        {
                            bu_status = BounceUpdaterStatus.UpdateQueued;
                        }
                        else
                        {
                            bu_status = BounceUpdaterStatus.InvalidUpdateHandle;

                            Logger.Instance.appendWarn("GetProductUpdateStatus(): bu_status = " + bu_status);
                        }
                    }
                    else
                    {
                        // Database codes: -3 cancelled, -2 and -1 failed, 0 queued, 1 in progress,
                        // 2 successful; any other value is Unknown.
                        switch ((int)status)
                        {
                            case -3: bu_status = BounceUpdaterStatus.UpdateCancelled; break;
                            case -2: bu_status = BounceUpdaterStatus.UpdateFailed; break;
                            case -1: bu_status = BounceUpdaterStatus.UpdateFailed; break;
                            case 0: bu_status = BounceUpdaterStatus.UpdateQueued; break;
                            case 1: bu_status = BounceUpdaterStatus.UpdateInProgress; break;
                            case 2: bu_status = BounceUpdaterStatus.UpdateSuccessful; break;
                            default: bu_status = BounceUpdaterStatus.Unknown; break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;

                    bu_status = BounceUpdaterStatus.InternalFault;
                    Logger.Instance.appendError("GetProductUpdateStatus(): bu_status = " + bu_status + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }

            return bu_status;
        }

        /// <summary>
        /// Appends, without clearing the list first, one entry per row of status_product_update_tbl
        /// owned by this ApplicationId, in the order the query returns them. On an error the
        /// entries read so far stay in the list and the failure is only logged and stored in
        /// last_sql_error.
        /// </summary>
        public void GetProductUpdateStatus(ref List<CurrentUpdateStatus> update_status)
        {
            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText = "SELECT api_product_update_id, update_tag, status, product_tbl.externalIdentifier, cAction, update_page, show_update " +
                                        "FROM status_product_update_tbl " +
                                        "LEFT JOIN product_tbl ON product_tbl.product_id = status_product_update_tbl.product_id " +
                                        "WHERE application_id=@p_application_id";
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_application_id", DbType.Int32, ApplicationId));

                    dr = cmd.ExecuteReader();
                    while (dr.Read())
                    {
                        CurrentUpdateStatus cus;
                        cus.update_handle = Convert.ToInt32(dr["api_product_update_id"].ToString());
                        cus.update_tag = dr["update_tag"].ToString();
                        // LEFT JOIN: a row whose product no longer exists has a null
                        // externalIdentifier, which ToString turns into an empty string.
                        cus.external_product_id = dr["externalIdentifier"].ToString();

                        int ustatus = Convert.ToInt32(dr["status"].ToString());
                        // A row with status -1 is reported as UpdateFailed here, as the
                        // single-handle overload reports it.
                        switch (ustatus)
                        {
                            case -3: cus.update_status = BounceUpdaterStatus.UpdateCancelled; break;
                            case -2: cus.update_status = BounceUpdaterStatus.UpdateFailed; break;
                            case -1: cus.update_status = BounceUpdaterStatus.UpdateFailed; break;
                            case 0: cus.update_status = BounceUpdaterStatus.UpdateQueued; break;
                            case 1: cus.update_status = BounceUpdaterStatus.UpdateInProgress; break;
                            case 2: cus.update_status = BounceUpdaterStatus.UpdateSuccessful; break;
                            default: cus.update_status = BounceUpdaterStatus.Unknown; break;
                        }

                        // The direct int unboxing requires update_page and show_update to be
                        // non-null int columns; anything else throws, ends the loop and lands in
                        // the catch with the partial list kept.
                        cus.page = ConvertToPage((int)dr["update_page"]);

                        int cAction = Convert.ToInt32(dr["cAction"].ToString());
                        int show_update = (int)dr["show_update"];
                        cus.job_type = GetProductJobType(cAction, show_update);

                        update_status.Add(cus);
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("GetProductUpdateStatus(): _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (dr != null)
                    {
                        dr.Close();
                    }
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Reads finished updates for this application through the API_GetCompletedProductUpdates
        /// procedure and appends one entry per row. Only cancelled, failed and successful codes are
        /// mapped; any other status, including 0 and 1, comes out as Unknown.
        /// </summary>
        public void GetCompletedProductUpdates(ref List<CurrentUpdateStatus> update_status)
        {
            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "API_GetCompletedProductUpdates";
                    cmd.Parameters.Add(db.AddParameter(cmd, "@application_id", DbType.Int32, ApplicationId));

                    dr = cmd.ExecuteReader();
                    while (dr.Read())
                    {
                        CurrentUpdateStatus cus;
                        cus.update_handle = Convert.ToInt32(dr["api_product_update_id"].ToString());
                        cus.update_tag = dr["update_tag"].ToString();
                        cus.external_product_id = dr["external_product_id"].ToString();

                        int ustatus = Convert.ToInt32(dr["status"].ToString());
                        switch (ustatus)
                        {                        
                            case -3: cus.update_status = BounceUpdaterStatus.UpdateCancelled; break;                        
                            case -2: cus.update_status = BounceUpdaterStatus.UpdateFailed; break;
                            case -1: cus.update_status = BounceUpdaterStatus.UpdateFailed; break;
                            case 2: cus.update_status = BounceUpdaterStatus.UpdateSuccessful; break;
                            default: cus.update_status = BounceUpdaterStatus.Unknown; break;
                        }

                        // Page and job type are derived the same way as in GetProductUpdateStatus,
                        // so both lists describe jobs alike.
                        cus.page = ConvertToPage((int)dr["update_page"]);

                        int cAction = Convert.ToInt32(dr["cAction"].ToString());
                        int show_update = (int)dr["show_update"];
                        cus.job_type = GetProductJobType(cAction, show_update);

                        Logger.Instance.appendInfo(
                            "GetCompletedProductUpdates(): update_handle = " + cus.update_handle +
                            " , update_tag = " + cus.update_tag + " , update_status = " + cus.update_status);

                        update_status.Add(cus);
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("GetCompletedProductUpdates(): _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (dr != null)
                    {
                        dr.Close();
                    }
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Lists each EPOP whose last product update is the given handle, provided that update
        /// ended with status -2, -1 or 2; a handle that is still queued or running therefore
        /// returns no rows. Results are appended to info_list and errors are only logged.
        /// </summary>
        public void GetCompletedUpdateInfo(int update_handle, ref List<EpopInfo> info_list)
        {
            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                Logger.Instance.appendInfo("GetCompletedUpdateInfo(): update_handle = " + update_handle + " , info_list = " + info_list);

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText =
                            // update result, retries, temperature, battery status, failed reason
                            "SELECT display_tbl.serialNumber AS displaySerialNumber, " +
                                    "display_tbl.lastUpdate, " +
                                    "display_tbl.lastBatteryLevel, " +
                                    "display_tbl.lastTemperature, " +
                                    "display_tbl.lastRetryCount, " +
                                    "display_tbl.lastFailedReason, " +
                                    "display_tbl.lastRetryCount, " +
                                    "display_tbl.lastUpdateTime, " +

                            // product sku, update tag
                                    "product_tbl.externalIdentifier, " +
                                    "status_product_update_tbl.update_tag, " +

                            // last rssi
                                    "display_tbl.lastRSSI, " +

                            // page, update type
                                    "status_product_update_tbl.update_page, " +
                                    "status_product_update_tbl.show_update, " +
                                    "status_product_update_tbl.cAction, " +

                            // last known communicator
                                    "antenna_tbl.serialNumber AS antennaSerialNumber " +
                            "FROM display_tbl " +
                            "LEFT JOIN assigned_display_tbl ON assigned_display_tbl.display_id = display_tbl.display_id " +
                            "LEFT JOIN product_tbl ON assigned_display_tbl.product_id = product_tbl.product_id " +
                            "LEFT JOIN status_product_update_tbl ON status_product_update_tbl.product_id = product_tbl.product_id " +
                            "LEFT JOIN antenna_tbl ON antenna_tbl.antenna_id = display_tbl.antenna_id " +
                            "WHERE status_product_update_tbl.api_product_update_id = @p_update_id " +
                                "AND status_product_update_tbl.api_product_update_id = display_tbl.lastProductUpdateId " +
                                "AND (status_product_update_tbl.status=-2" +
                                " OR status_product_update_tbl.status=-1" +
                                " OR status_product_update_tbl.status=2)";

                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_id", DbType.Int32, update_handle));

                    dr = cmd.ExecuteReader();

                    while (dr.Read())
                    {
                        EpopInfo ei;

                        ei.epop_id = dr["displaySerialNumber"].ToString();
                        ei.assigned_product_id = dr["externalIdentifier"].ToString();
                        ei.update_tag = dr["update_tag"].ToString();
                        ei.retries = Convert.ToInt32(dr["lastRetryCount"].ToString());
                        // A null completion time becomes a DateTime with 0 ticks, that is
                        // DateTime.MinValue.
                        if (dr["lastUpdateTime"] == DBNull.Value)
                            ei.update_completion_time = new System.DateTime(0);
                        else
                            ei.update_completion_time = Convert.ToDateTime(dr["lastUpdateTime"]);

                        // check for OK
                        int lastUpdate = Convert.ToInt32(dr["lastUpdate"].ToString());

                        // lastUpdate 1 marks success. Temperature and battery are read only on
                        // success; any other value is treated as a failure whose reason comes from
                        // lastFailedReason, and the readings are set to their unknown values.
                        if (lastUpdate == 1)
                        {
                            ei.update_result = CompletedUpdateResult.UpdateSuccessful;
                            ei.failed_reason = "";

                            if (dr["lastTemperature"] != DBNull.Value)
                            {
                                // Converted through double so fractional readings round to the
                                // nearest whole degree; Convert.ToInt32 rounds halves to even, so
                                // 22.5 gives 22 and 23.5 gives 24.
                                double temp = Convert.ToDouble(dr["lastTemperature"].ToString());
                                ei.temperature = Convert.ToInt32(temp);
                            }
                            else
                            {
                                ei.temperature = -999;
                            }

                            if (dr["lastBatteryLevel"] != DBNull.Value)
                            {
                                // Example: a stored level of 2.7 gives Good, 2.1 gives Poor, and
                                // exactly -1 gives "n/a" with Unknown health.
                                ei.battery_health = ConvertBatteryVoltage(Convert.ToDouble(dr["lastBatteryLevel"].ToString()), out ei.battery_status);
                            }
                            else
                            {
                                ei.battery_status = "Unknown";
                                ei.battery_health = EpopBatteryHealth.Unknown;
                            }
                        }
                        else
                        {
                            int lastFailedReason = Convert.ToInt32(dr["lastFailedReason"].ToString());
                            ei.battery_status = "Unknown";
                            ei.temperature = -999;
                            ei.battery_health = EpopBatteryHealth.Unknown;

                            // Codes are WGUEAction values. 4 and 5 both report InternalFault with
                            // the code in the text, low battery also sets battery_health to
                            // Replace, and an unlisted code such as 12 gives Unknown with the text
                            // "Unknown failure (12)".
                            switch (lastFailedReason)
                            {
                                case (int)WGUEAction.completeInvalidImage:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_InvalidImage;
                                    ei.failed_reason = "Image is not valid";
                                    break;
                                case (int)WGUEAction.completePageNotSupported:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_PageNotSupported;
                                    ei.failed_reason = "Page not supported";
                                    break;
                                case (int)WGUEAction.completePageNotSupportedByEpopFirmware:   // same as VERSION_ERR
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_InvalidEPOPFirmware;
                                    ei.failed_reason = "EPOP has the wrong firmware";
                                    break;
                                case (int)WGUEAction.completeBatteryError:   // same as SYS_ERR
                                case (int)WGUEAction.completeTempSensorError:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_InternalFault;
                                    ei.failed_reason = "Internal fault (" + lastFailedReason + ")";
                                    break;
                                case (int)WGUEAction.completeNoLut:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_EpopNotConfigured;
                                    ei.failed_reason = "The epop is not configured";
                                    break;                            
                                case (int)WGUEAction.completeLowBattery:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_EpopLowBattery;
                                    ei.failed_reason = "The epops battery needs replacing";
                                    ei.battery_health = EpopBatteryHealth.Replace;
                                    break;
                                case (int)WGUEAction.completeExpiredLut:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_EpopNoLUT;
                                    ei.failed_reason = "The epop has no LUT";
                                    break;
                                case (int)WGUEAction.completeCommunicationError:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_RFCommsFailure;
                                    ei.failed_reason = "Unable to communciate with epop via RF";
                                    break;
                                default:
                                    ei.update_result = CompletedUpdateResult.Unknown;
                                    ei.failed_reason = "Unknown failure (" + lastFailedReason + ")";
                                    break;
                            }
                        }

                        ei.page = ConvertToPage((int)dr["update_page"]);

                        int cAction = Convert.ToInt32(dr["cAction"].ToString());
                        int show_update = (int)dr["show_update"];
                        ei.job_type = GetProductJobType(cAction, show_update);

                        // lastRSSI, like lastRetryCount, lastUpdate and lastFailedReason, must be
                        // non-null: Convert.ToInt32 of the empty string produced from DBNull
                        // throws and stops the remaining rows.
                        ei.rssi = Convert.ToInt32(dr["lastRSSI"].ToString());
                        ei.last_successful_server = dr["antennaSerialNumber"].ToString();

                        info_list.Add(ei);
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("GetCompletedUpdateInfo(): _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (dr != null)
                    {
                        dr.Close();
                    }
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Same row mapping as GetCompletedUpdateInfo, but rows come from the
        /// BounceAPI_GetLastCompletedUpdateInfo procedure keyed by the product's external id
        /// instead of an update handle. ei starts from its default here, so on success with a null
        /// battery level battery_status stays null rather than "Unknown".
        /// </summary>
        public void GetLastCompletedUpdateInfo(string external_product_id, ref List<EpopInfo> info_list)
        {
            DbDataReader dr = null;
            DbCommand cmd = null;
            Database db = null;

            try
            {
                Logger.Instance.appendInfo("GetLastCompletedUpdateInfo(): external_product_id = " + external_product_id + " , info_list = " + info_list);

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText = "BounceAPI_GetLastCompletedUpdateInfo";
                    cmd.CommandType = CommandType.StoredProcedure;

                    cmd.Parameters.Add(db.AddParameter(cmd, "@extenal_identifier", DbType.String, ProductInterface.ProductIIDSize, external_product_id));

                    dr = cmd.ExecuteReader();

                    while (dr.Read())
                    {
                        EpopInfo ei = default(EpopInfo);

                        ei.epop_id = dr["displaySerialNumber"].ToString();
                        ei.assigned_product_id = dr["externalIdentifier"].ToString();
                        ei.update_tag = dr["update_tag"].ToString();
                        ei.retries = Convert.ToInt32(dr["lastRetryCount"].ToString());
                        ei.rssi = Convert.ToInt32(dr["lastRSSI"].ToString());
                        if (dr["lastUpdateTime"] == DBNull.Value)
                            ei.update_completion_time = new System.DateTime(0);
                        else
                            ei.update_completion_time = Convert.ToDateTime(dr["lastUpdateTime"]);

                        int lastUpdate = Convert.ToInt32(dr["lastUpdate"].ToString());
                        if (lastUpdate == 1)
                        {
                            ei.update_result = CompletedUpdateResult.UpdateSuccessful;
                            ei.failed_reason = "";

                            if (dr["lastTemperature"] != DBNull.Value)
                            {
                                double temp = Convert.ToDouble(dr["lastTemperature"].ToString());
                                ei.temperature = Convert.ToInt32(temp);
                            }
                            else
                            {
                                ei.temperature = -999;
                            }

                            if (dr["lastBatteryLevel"] != DBNull.Value)
                            {
                                ei.battery_health = ConvertBatteryVoltage(Convert.ToDouble(dr["lastBatteryLevel"].ToString()), out ei.battery_status);
                            }
                            else
                            {
                                ei.battery_health = EpopBatteryHealth.Unknown;
                            }
                        }
                        else
                        {
                            int lastFailedReason = Convert.ToInt32(dr["lastFailedReason"].ToString());
                            ei.battery_status = "Unkown";
                            ei.temperature = -999;
                            ei.battery_health = EpopBatteryHealth.Unknown;

                            // Same code table as GetCompletedUpdateInfo; only the wording for an
                            // invalid image differs.
                            switch (lastFailedReason)
                            {
                                case (int)WGUEAction.completeInvalidImage:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_InvalidImage;
                                    ei.failed_reason = "Invalid Image";
                                    break;
                                case (int)WGUEAction.completePageNotSupported:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_PageNotSupported;
                                    ei.failed_reason = "Page not supported";
                                    break;
                                case (int)WGUEAction.completePageNotSupportedByEpopFirmware:        // same as VERSION_ERR
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_InvalidEPOPFirmware;
                                    ei.failed_reason = "EPOP has the wrong firmware";
                                    break;
                                case (int)WGUEAction.completeBatteryError:  // same as SYS_ERR
                                case (int)WGUEAction.completeTempSensorError:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_InternalFault;
                                    ei.failed_reason = "Internal fault (" + lastFailedReason + ")";
                                    break;
                                case (int)WGUEAction.completeNoLut:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_EpopNotConfigured;
                                    ei.failed_reason = "The epop is not configured";
                                    break;                            
                                case (int)WGUEAction.completeLowBattery:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_EpopLowBattery;
                                    ei.failed_reason = "The epops battery needs replacing";
                                    ei.battery_health = EpopBatteryHealth.Replace;
                                    break;
                                case (int)WGUEAction.completeExpiredLut:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_EpopNoLUT;
                                    ei.failed_reason = "The epop has no LUT";
                                    break;
                                case (int)WGUEAction.completeCommunicationError:
                                    ei.update_result = CompletedUpdateResult.UpdateFailed_RFCommsFailure;
                                    ei.failed_reason = "Unable to communciate with epop via RF";
                                    break;
                                default:
                                    ei.update_result = CompletedUpdateResult.Unknown;
                                    ei.failed_reason = "Unknown failure (" + lastFailedReason + ")";
                                    break;
                            }
                        }

                        // Page, job type and last server are set for success and failure alike.
                        ei.page = ConvertToPage((int)dr["update_page"]);

                        int cAction = Convert.ToInt32(dr["cAction"].ToString());
                        int show_update = (int)dr["show_update"];
                        ei.job_type = GetProductJobType(cAction, show_update);

                        ei.last_successful_server = dr["antennaSerialNumber"].ToString();

                        info_list.Add(ei);
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("GetLastCompletedUpdateInfo(): _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (dr != null)
                    {
                        dr.Close();
                    }
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns true if at least one update row has status 1, across all applications when any
        /// is true or only for this ApplicationId otherwise. Errors also return false, so false
        /// does not prove that nothing is in progress.
        /// </summary>
        public bool UpdatesBeingProcessed(bool any)
        {
            bool ret = false;
            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                Logger.Instance.appendInfo("UpdatesBeingProcessed(): any = " + any);

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);

                    if (any)
                    {
                        cmd.CommandText = "SELECT TOP 1 status_product_update_id FROM status_product_update_tbl WHERE status = 1";
                    }
                    else
                    {
                        cmd.CommandText = "SELECT TOP 1 status_product_update_id FROM status_product_update_tbl WHERE application_id=@p_application_id AND status = 1";
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_application_id", DbType.Int32, ApplicationId));
                    }

                    dr = cmd.ExecuteReader();

                    // HasRows is enough to answer; TOP 1 keeps the query to at most one row.
                    if (dr.HasRows)
                    {
                        ret = true;
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("UpdatesBeingProcessed(): _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }

            return ret;
        }


        /// <summary>
        /// Runs BounceGUIForceEpopUpdate for one serial number and maps its return value: 1 gives
        /// OkGeneral, -1 gives FailedEpopHasNoValidImage, and any other value leaves Undefined.
        /// Exceptions, including a failed connection, give FailedDatabaseAccess.
        /// </summary>
        public BounceUpdateRequest ForceEPOPToRefreshImage(string epop_serial_number)
        {
            BounceUpdateRequest ret = BounceUpdateRequest.Undefined;
            DbCommand cmd = null;
            Database db = null;

            Logger.Instance.appendInfo("ForceEPOPToRefreshImage(): epop_serial_number = " + epop_serial_number);

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                // Parameters may be added before CommandText and CommandType are set; nothing is
                // sent until ExecuteNonQuery.
                cmd.Parameters.Add(db.AddParameter(cmd, "@serialNumber", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                cmd.CommandText = "BounceGUIForceEpopUpdate";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.Add(db.AddReturnParameter(cmd, "@ret", DbType.Int32));

                cmd.ExecuteNonQuery();

                int result = (int)cmd.Parameters["@ret"].Value;
                if (result == 1)
                {
                    ret = BounceUpdateRequest.OkGeneral;
                }
                else if (result == -1)
                {
                    ret = BounceUpdateRequest.FailedEpopHasNoValidImage;
                }
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("ForceEPOPToRefreshImage(): _last_sql_error = " + _last_sql_error);
                ret = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// Runs BounceAPI_ForceEPOPToDisplayCurrentProductImage and maps its return value: 1 gives
        /// OkGeneral, -1 FailedProductHasNoValidImage, -2 FailedEpopNotAssignedToAProduct, and any
        /// other value leaves Undefined.
        /// </summary>
        public BounceUpdateRequest ForceEPOPToDisplayCurrentProductImage(string epop_serial_number)
        {
            BounceUpdateRequest ret = BounceUpdateRequest.Undefined;
            DbCommand cmd = null;
            Database db = null;

            Logger.Instance.appendInfo("ForceEPOPToDisplayCurrentProductImage(): epop_serial_number = " + epop_serial_number);

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.Parameters.Add(db.AddParameter(cmd, "@serialNumber", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                cmd.CommandText = "BounceAPI_ForceEPOPToDisplayCurrentProductImage";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.Add(db.AddReturnParameter(cmd, "@ret", DbType.Int32));

                cmd.ExecuteNonQuery();

                int result = (int)cmd.Parameters["@ret"].Value;
                if (result == 1)
                {
                    ret = BounceUpdateRequest.OkGeneral;
                }
                else if (result == -1)
                {
                    ret = BounceUpdateRequest.FailedProductHasNoValidImage;
                }
                else if (result == -2)
                {
                    ret = BounceUpdateRequest.FailedEpopNotAssignedToAProduct;
                }
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("ForceEPOPToDisplayCurrentProductImage(): _last_sql_error = " + _last_sql_error);
                ret = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }




        /// <summary>
        /// Appends one ProductBatchInfo per row of Product_Batch_Status_vw whose batch equals
        /// batch_id and returns true once the whole read finished. An unknown batch returns true
        /// with nothing added; false means a database error, and rows read before it stay in the
        /// list.
        /// </summary>
        public bool GetProductBatchStatus(string batch_id, ref List<ProductBatchInfo> info)
        {
            bool ret = false;
            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {                
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_batch_id", DbType.String, UpdateTagSize, batch_id));
                cmd.CommandText =
                        "SELECT ProductSKU, status, failure_reason, time_stamp, action, page, batch " +
                        "FROM Product_Batch_Status_vw WHERE batch = @p_batch_id";

                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    ProductBatchInfo pbi;

                    pbi.external_product_id = dr["ProductSKU"].ToString();
                    pbi.batch_id = dr["batch"].ToString();
                    switch (Convert.ToInt32(dr["status"]))
                    {
                        // The view's status 0 is Completed and 1 InProgress; other values are
                        // Unknown.
                        case 0: pbi.status = JobStatus.Completed; break;
                        case 1: pbi.status = JobStatus.InProgress; break;
                        default: pbi.status = JobStatus.Unknown; break;
                    }
                    pbi.result = ProductJobResult.Unknown;
                    // Result rule: a null failure_reason gives Success on a completed row and
                    // stays Unknown on an in-progress row; -2 gives Failed, -1 Partial, other
                    // codes Unknown.
                    if (dr["failure_reason"] == DBNull.Value)
                    {
                        if (pbi.status == JobStatus.Completed)
                        {
                            pbi.result = ProductJobResult.Success;
                        }
                    }
                    else
                    {
                        switch (Convert.ToInt32(dr["failure_reason"]))
                        {
                            case -2: pbi.result = ProductJobResult.Failed; break;
                            case -1: pbi.result = ProductJobResult.Partial; break;                                
                            default: pbi.result = ProductJobResult.Unknown; break;
                        }
                    }
                    if (dr["time_stamp"] == DBNull.Value)
                        pbi.completed_time = new System.DateTime(0);
                    else
                        pbi.completed_time = Convert.ToDateTime(dr["time_stamp"]);
                    // The view's action codes 1, 2 and 3 map to update, download and display; any
                    // other code is Unknown.
                    switch (Convert.ToInt32(dr["action"]))
                    {
                        case 1: pbi.action = JobType.UpdateProductImage; break;
                        case 2: pbi.action = JobType.DownloadProductImage; break;
                        case 3: pbi.action = JobType.DisplayProductImage; break;
                        default: pbi.action = JobType.Unknown; break;
                    }
                    // The page column must be convertible to an int; a null page throws and ends
                    // the read.
                    pbi.page = Convert.ToInt32(dr["page"]);

                    info.Add(pbi);
                }

                ret = true;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetProductBatchStatus(): _last_sql_error = " + _last_sql_error);
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// Per-EPOP version of GetProductBatchStatus over EPOP_Batch_Status_vw, with the same
        /// status rule, the same true/false meaning and the same appending behaviour.
        /// </summary>
        public bool GetEPOPBatchStatus(string batch_id, ref List<EPOPBatchInfo> info)
        {
            bool ret = false;
            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_batch_id", DbType.String, UpdateTagSize, batch_id));
                cmd.CommandText =
                        "SELECT epopSerialNumber, ProductSKU, status, failure_reason, time_stamp, action, page, batch " +
                        "FROM EPOP_Batch_Status_vw WHERE batch = @p_batch_id";

                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    EPOPBatchInfo ebi;

                    ebi.epop_id = dr["epopSerialNumber"].ToString();
                    ebi.external_product_id = dr["ProductSKU"].ToString();
                    ebi.batch_id = dr["batch"].ToString();
                    switch (Convert.ToInt32(dr["status"]))
                    {
                        case 0: ebi.status = JobStatus.Completed; break;
                        case 1: ebi.status = JobStatus.InProgress; break;
                        default: ebi.status = JobStatus.Unknown; break;
                    }
                    ebi.result = CompletedUpdateResult.Unknown;
                    if (dr["failure_reason"] == DBNull.Value)
                    {
                        if (ebi.status == JobStatus.Completed)
                        {
                            ebi.result = CompletedUpdateResult.UpdateSuccessful;
                        }
                    }
                    else
                    {
                        // In this view failure_reason holds WGUEAction codes, unlike the product
                        // view where it holds -1 or -2, so the switch mirrors the one in
                        // GetCompletedUpdateInfo.
                        switch (Convert.ToInt32(dr["failure_reason"]))
                        {
                            case (int)WGUEAction.completeInvalidImage:
                                ebi.result = CompletedUpdateResult.UpdateFailed_InvalidImage;
                                break;
                            case (int)WGUEAction.completePageNotSupported:
                                ebi.result = CompletedUpdateResult.UpdateFailed_PageNotSupported;
                                break;
                            case (int)WGUEAction.completePageNotSupportedByEpopFirmware:        // same as VERSION_ERR
                                ebi.result = CompletedUpdateResult.UpdateFailed_InvalidEPOPFirmware;
                                break;
                            case (int)WGUEAction.completeBatteryError:  // same as SYS_ERR
                            case (int)WGUEAction.completeTempSensorError:
                                ebi.result = CompletedUpdateResult.UpdateFailed_InternalFault;
                                break;
                            case (int)WGUEAction.completeNoLut:
                                ebi.result = CompletedUpdateResult.UpdateFailed_EpopNotConfigured;
                                break;
                            case (int)WGUEAction.completeExpiredLut:
                                ebi.result = CompletedUpdateResult.UpdateFailed_EpopNoLUT;
                                break;
                            case (int)WGUEAction.completeLowBattery:
                                ebi.result = CompletedUpdateResult.UpdateFailed_EpopLowBattery;
                                break;
                            case (int)WGUEAction.completeCommunicationError:
                                ebi.result = CompletedUpdateResult.UpdateFailed_RFCommsFailure;
                                break;
                            default:
                                ebi.result = CompletedUpdateResult.Unknown;
                                break;
                        }
                    }
                    if (dr["time_stamp"] == DBNull.Value)
                        ebi.completed_time = new System.DateTime(0);
                    else
                        ebi.completed_time = Convert.ToDateTime(dr["time_stamp"]);
                    switch (Convert.ToInt32(dr["action"]))
                    {
                        case 1: ebi.action = JobType.UpdateProductImage; break;
                        case 2: ebi.action = JobType.DownloadProductImage; break;
                        // The display case is matched through
                        // SystemInterface.InternalcActions.EpopDisplayImage instead of a literal
                        // 3.
                        case (int)SystemInterface.InternalcActions.EpopDisplayImage: ebi.action = JobType.DisplayProductImage; break;
                        default: ebi.action = JobType.Unknown; break;
                    }
                    ebi.page = Convert.ToInt32(dr["page"]);

                    info.Add(ebi);
                }

                ret = true;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetEPOPBatchStatus(): _last_sql_error = " + _last_sql_error);
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        
        /// <summary>
        /// Builds the params1 text sent with a ping: one key=value pair per flag in the order
        /// rfstat, timer, battery, temperature, numupdates, separated by commas. Example: timer
        /// alone gives "rfstat=0,timer=1,battery=0,temperature=0,numupdates=0". When every flag is
        /// false a fixed default string is returned instead.
        /// </summary>
        private string CalculatePingParameter(bool rfStats, bool timer, bool battery, bool temperature, bool num_updates)
        {
            string s = "";

            if ((!rfStats) &&
                (!timer) &&
                (!battery) &&
                (!temperature) &&
                (!num_updates))
            {
                s = "timer=1, battery=0, temperature=0, rfstats=1, numupdates=0";
            }
            else
            {              
                if (rfStats)
                {
                    s = s + "rfstat=1,";
                }
                else
                {
                    s = s + "rfstat=0,";
                }

                if (timer)
                {
                    s = s + "timer=1,";
                }
                else
                {
                    s = s + "timer=0,";
                }                

                if (battery)
                {
                    s = s + "battery=1,";
                }
                else
                {
                    s = s + "battery=0,";
                }

                if (temperature)
                {
                    s = s + "temperature=1,";
                }
                else
                {
                    s = s + "temperature=0,";
                }

                if (num_updates)
                {
                    s = s + "numupdates=1";
                }
                else
                {
                    s = s + "numupdates=0";
                }
            }

            return s.TrimEnd(',');
        }
        

        /// <summary>
        /// Queues a ping for one EPOP as a bounce_manager_queue_tbl row with cAction 13, asking
        /// only for the timer reading. A random number written as update_tag becomes ping_handle,
        /// which GetEpopPingStatus later looks up; on any failure ping_handle stays -1.
        /// </summary>
        public BounceUpdateRequest PingEpop(string epop_serial_number, BounceUpdatePriority priority, ref int ping_handle)
        {
            ping_handle = -1;

            BounceUpdateRequest ret = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            Database db = null;
            try
            {
                // EpopExists is checked first, so an unknown serial returns FailedInvalidEpop
                // before any connection is opened.
                if (buapi.productInterface.EpopExists(epop_serial_number))
                {
                    Boolean timer = true;
                    Boolean temperature = false;
                    Boolean battery = false;
                    Boolean rfStats = false;
                    Boolean num_updates = false;

                    System.Random rand = new System.Random();
                    // Random.Next excludes its upper bound, so the handle lies between 0 and
                    // Int32.MaxValue - 1 and is never negative, which keeps -1 free to mean no
                    // handle.
                    int ping_idx = rand.Next(0, Int32.MaxValue);


                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);

                    // INSERT ... SELECT adds a row only when the display with that serial has
                    // configured = 2; zero rows inserted means the display is missing or not in
                    // that state and is reported as FailedInvalidEpop. The LEFT JOIN still queues
                    // a display that has no antenna, with a null antenna_id.
                    cmd.CommandText =
                        "INSERT INTO bounce_manager_queue_tbl " +
                            "(display_id, antenna_id, application_id, rfVersion, cAction, priority, slot, params1, update_tag) " +
                            "(SELECT display_tbl.display_id, antenna_tbl.antenna_id, @application_id, display_tbl.rfVersion, 13 AS cAction, @priority, slot, @params1, @update_tag " +
                            "FROM display_tbl " +
                            "LEFT JOIN antenna_tbl ON display_tbl.antenna_id = antenna_tbl.antenna_id " +
                            "WHERE display_tbl.serialNumber = @serialNumber AND configured = 2)";

                    cmd.Parameters.Add(db.AddParameter(cmd, "@application_id", DbType.Int32, ApplicationId));


                    cmd.Parameters.Add(db.AddParameter(cmd, "@priority", DbType.Int32, Convert.ToInt32(priority)));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@serialNumber", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                    // The handle is stored as text in update_tag, which is how the status query
                    // finds this row again.
                    cmd.Parameters.Add(db.AddParameter(cmd, "@update_tag", DbType.String, UpdateTagSize, ping_idx.ToString()));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@params1", DbType.String, 255, CalculatePingParameter(rfStats, timer, battery, temperature, num_updates))); 

                    // Errors from the insert itself are reported as FailedInvalidEpop; only
                    // failures outside it, such as opening the connection, give
                    // FailedDatabaseAccess.
                    try
                    {
                        if (cmd.ExecuteNonQuery() > 0)
                        {
                            ret = BounceUpdateRequest.OkUpdateQueued;
                            ping_handle = ping_idx;
                        }
                        else
                        {
                            ret = BounceUpdateRequest.FailedInvalidEpop;
                        }
                    }
                    catch
                    {
                        ret = BounceUpdateRequest.FailedInvalidEpop;
                    }
                }
                else
                {
                    ret = BounceUpdateRequest.FailedInvalidEpop;
                }
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("PingEpop() -> {0}", ex.Message));
                ret = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// Same as the other overload, but each bit of mode selects a reading. Example: mode 21 (1
        /// + 4 + 16) requests timer, battery and number of updates; mode 0 selects nothing, and
        /// CalculatePingParameter then sends its default string.
        /// </summary>
        public BounceUpdateRequest PingEpop(string epop_serial_number, BounceUpdatePriority priority, byte mode, ref int ping_handle)
        {
            ping_handle = -1;

            BounceUpdateRequest ret = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            Database db = null;
            try
            {
                if (buapi.productInterface.EpopExists(epop_serial_number))
                {
                    Boolean timer = false;
                    Boolean temperature = false;
                    Boolean battery = false;
                    Boolean rfStats = false;
                    Boolean num_updates = false;

                    if ((mode & ping_timer_bit) == ping_timer_bit)
                    {
                        timer = true;
                    }
                    if ((mode & ping_temperature_bit) == ping_temperature_bit)
                    {
                        temperature = true;
                    }
                    if ((mode & ping_battery_bit) == ping_battery_bit)
                    {
                        battery = true;
                    }
                    if ((mode & ping_rfStats_bit) == ping_rfStats_bit)
                    {
                        rfStats = true;
                    }
                    if ((mode & ping_num_updates_bit) == ping_num_updates_bit)
                    {
                        num_updates = true;
                    }

                    System.Random rand = new System.Random();
                    int ping_idx = rand.Next(0, Int32.MaxValue);


                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    
                    cmd.CommandText =
                        "INSERT INTO bounce_manager_queue_tbl " +
                            "(display_id, antenna_id, application_id, rfVersion, cAction, priority, slot, params1, update_tag) " +
                            "(SELECT display_tbl.display_id, antenna_tbl.antenna_id, @application_id, display_tbl.rfVersion, 13 AS cAction, @priority, slot, @params1, @update_tag " +
                            "FROM display_tbl " +
                            "LEFT JOIN antenna_tbl ON display_tbl.antenna_id = antenna_tbl.antenna_id " +
                            "WHERE display_tbl.serialNumber = @serialNumber AND configured = 2)";

                    cmd.Parameters.Add(db.AddParameter(cmd, "@application_id", DbType.Int32, ApplicationId));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@priority", DbType.Int32, Convert.ToInt32(priority)));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@serialNumber", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@update_tag", DbType.String, UpdateTagSize, ping_idx.ToString()));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@params1", DbType.String, 255, CalculatePingParameter(rfStats, timer, battery, temperature, num_updates))); 

                    try
                    {
                        if (cmd.ExecuteNonQuery() > 0)
                        {
                            ret = BounceUpdateRequest.OkUpdateQueued;
                            ping_handle = ping_idx;
                        }
                        else
                        {
                            ret = BounceUpdateRequest.FailedInvalidEpop;
                        }
                    }
                    catch
                    {
                        ret = BounceUpdateRequest.FailedInvalidEpop;
                    }
                }
                else
                {
                    ret = BounceUpdateRequest.FailedInvalidEpop;
                }
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("PingEpop() -> {0}", ex.Message));
                ret = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// Passes the handle as text because PingEpop stored it in update_tag, and casts the
        /// procedure's return value to BouncePingStatus. OkGeneral only means the query ran; the
        /// ping outcome is in status, which stays Unknown on a database error.
        /// </summary>
        public BounceUpdateRequest GetEpopPingStatus(int ping_handle, ref BouncePingStatus status)
        {
            BounceUpdateRequest ret = BounceUpdateRequest.Undefined;
            status = BouncePingStatus.Unknown;
            DbCommand cmd = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "BounceAPI_PingEPOPStatus";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.Add(db.AddParameter(cmd, "@update_tag", DbType.String, UpdateTagSize, ping_handle.ToString()));
                cmd.Parameters.Add(db.AddReturnParameter(cmd, "@result", DbType.Int32));

                cmd.ExecuteNonQuery();

                status = (BouncePingStatus)cmd.Parameters["@result"].Value;

                ret = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("GetEpopPingStatus() -> {0}", ex.Message));
                ret = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// Takes the newest ping audit row for the serial, the one with the highest
        /// audit_display_ping_id; result 1 is PingSuccessful and any other value PingFailed. No
        /// audit row at all gives FailedInvalidEpop with status left Unknown.
        /// </summary>
        public BounceUpdateRequest GetLastEpopPingResult(string epop_serial_number, ref BouncePingStatus status)
        {
            BounceUpdateRequest ret = BounceUpdateRequest.Undefined;
            status = BouncePingStatus.Unknown;
            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                // When the join yields several rows for the same ping id, ordering result DESC
                // second puts a result of 1 ahead of lower values.
                cmd.CommandText = "SELECT TOP 1 A.audit_display_ping_id, A.result FROM audit_display_ping_tbl A LEFT JOIN audit_epop_stats_tbl B ON B.bounce_manager_queue_id = A.bounce_manager_queue_id " +
                    "WHERE A.epopSerialNumber = @serialNumber " +
                    "ORDER BY audit_display_ping_id DESC, A.result DESC";
                
                cmd.Parameters.Add(db.AddParameter(cmd, "@serialNumber", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));

                dr = cmd.ExecuteReader();
                if (dr.Read())
                {
                    if ((int)dr["result"] == 1)
                    {
                        status = BouncePingStatus.PingSuccessful;
                    }
                    else
                    {
                        status = BouncePingStatus.PingFailed;
                    }

                    ret = BounceUpdateRequest.OkGeneral;
                }
                else
                {
                    ret = BounceUpdateRequest.FailedInvalidEpop;
                }
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("GetLastEpopPingResult() -> {0}", ex.Message));
                ret = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// Same row selection as the other overload but also returns the readings. On success, null
        /// columns become null members; on failure only status, communicator (taken from the last
        /// successful server) and null readings are set, while numberOfUpdates and roamed keep
        /// whatever the caller passed in.
        /// </summary>
        public BounceUpdateRequest GetLastEpopPingResult(string epop_serial_number, ref BouncePingResult result)
        {
            BounceUpdateRequest ret = BounceUpdateRequest.Undefined;
            result.status = BouncePingStatus.Unknown;
            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = 
                    "SELECT TOP 1 audit_display_ping_id, A.result, timer, temperature, battery_level, A.numberOfUpdates, A.antennaSerialNumber, RSSI, LQI, packetErrors, transmissionFailures, missedSyncPackets, numberOfResyncs, A.lastSuccessfulServer FROM audit_display_ping_tbl A LEFT JOIN audit_epop_stats_tbl ON audit_epop_stats_tbl.bounce_manager_queue_id = A.bounce_manager_queue_id " +
                    "WHERE epopSerialNumber = @serialNumber " +
                    "ORDER BY audit_display_ping_id DESC, A.result DESC";


                cmd.Parameters.Add(db.AddParameter(cmd, "@serialNumber", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));

                dr = cmd.ExecuteReader();
                if (dr.Read())
                {
                    if ((int)dr["result"] == 1)
                    {
                        result.status = BouncePingStatus.PingSuccessful;

                        result.communicator = dr["antennaSerialNumber"].ToString();
                        if (dr["timer"] == DBNull.Value)
                        {
                            result.timer = null;
                        }
                        else
                        {
                            result.timer = Convert.ToSingle(dr["timer"].ToString());
                        }
                        if (dr["temperature"] == DBNull.Value)
                        {
                            result.temperature = null;
                        }
                        else
                        {
                            result.temperature = Convert.ToSingle(dr["temperature"].ToString());
                        }
                        if (dr["battery_level"] == DBNull.Value)
                        {
                            result.battery = null;
                        }
                        else
                        {
                            result.battery = Convert.ToSingle(dr["battery_level"].ToString());
                        }

                        if (dr["numberOfUpdates"] == DBNull.Value)
                        {
                            result.numberOfUpdates = null;
                        }
                        else
                        {
                            result.numberOfUpdates = Convert.ToInt32(dr["numberOfUpdates"].ToString());
                        }

                        EPOPStats stats;
                        // A null missedSyncPackets is taken to mean no statistics row joined; the
                        // other five statistics columns are then not read.
                        if (dr["missedSyncPackets"] != DBNull.Value)
                        {
                            stats.missedSyncPackets = Convert.ToInt32(dr["missedSyncPackets"].ToString());
                            stats.numberOfResyncs = Convert.ToInt32(dr["numberOfResyncs"].ToString());
                            stats.packetErrors = Convert.ToInt32(dr["packetErrors"].ToString());
                            stats.rssi = Convert.ToInt32(dr["RSSI"].ToString());
                            stats.lqi = Convert.ToInt32(dr["LQI"].ToString());
                            stats.transFailure = Convert.ToInt32(dr["transmissionFailures"].ToString());

                            result.rf_stats = stats;                            
                        }
                        else
                        {
                            result.rf_stats = null;
                        }

                        // do we have roaming?
                        if (dr["antennaSerialNumber"].ToString().Equals(dr["lastSuccessfulServer"].ToString()))
                        {
                            result.roamed = false;
                        }
                        else
                        {
                            result.roamed = true;
                        }
                    }
                    else
                    {
                        result.status = BouncePingStatus.PingFailed;

                        result.communicator = dr["lastSuccessfulServer"].ToString();
                        result.battery = null;
                        result.timer = null;
                        result.temperature = null;
                        result.rf_stats = null;
                    }

                    ret = BounceUpdateRequest.OkGeneral;
                }
                else
                {
                    ret = BounceUpdateRequest.FailedInvalidEpop;
                }
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("GetLastEpopPingResult() -> {0}", ex.Message));
                ret = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// Queues a built-in checkerboard display for one EPOP as a row with cAction 19 on page 1
        /// with show_update 1, using the same configured = 2 rule and random-handle scheme as
        /// PingEpop. params1 and params2 are fixed strings copied into the queue row unchanged.
        /// </summary>
        public BounceUpdateRequest EpopDisplayCheckerBoard(string epop_serial_number, BounceUpdatePriority priority, ref int epop_update_handle)
        {
            epop_update_handle = -1;

            BounceUpdateRequest ret = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            Database db = null;
            try
            {
                if (buapi.productInterface.EpopExists(epop_serial_number))
                {
                    System.Random rand = new System.Random();
                    int ping_idx = rand.Next(0, Int32.MaxValue);

                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);

                    cmd.CommandText =
                        "INSERT INTO bounce_manager_queue_tbl " +
                            "(display_id, antenna_id, application_id, rfVersion, cAction, update_page, show_update, priority, slot, params1, params2, update_tag) " +
                            "(SELECT display_tbl.display_id, antenna_tbl.antenna_id, @application_id, display_tbl.rfVersion, 19 AS cAction, 1 AS update_page, 1 AS show_update, @priority, slot, @params1, @params2, @update_tag " +
                            "FROM display_tbl " +
                            "LEFT JOIN antenna_tbl ON display_tbl.antenna_id = antenna_tbl.antenna_id " +
                            "WHERE display_tbl.serialNumber = @serialNumber AND configured = 2)";

                    cmd.Parameters.Add(db.AddParameter(cmd, "@application_id", DbType.Int32, ApplicationId));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@priority", DbType.Int32, Convert.ToInt32(priority)));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@serialNumber", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@update_tag", DbType.String, UpdateTagSize, ping_idx.ToString()));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@params1", DbType.String, 255, "BuiltInCheckerBoard"));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@params2", DbType.String, 255, "FUonLB"));

                    try
                    {
                        if (cmd.ExecuteNonQuery() > 0)
                        {
                            epop_update_handle = ping_idx;
                            ret = BounceUpdateRequest.OkUpdateQueued;
                        }
                        else
                        {
                            ret = BounceUpdateRequest.FailedInvalidEpop;
                        }
                    }
                    catch
                    {
                        ret = BounceUpdateRequest.FailedInvalidEpop;
                    }
                }
                else
                {
                    ret = BounceUpdateRequest.FailedInvalidEpop;
                }
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("EpopDisplayCheckerBoard() -> {0}", ex.Message));
                ret = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// Looks the handle up by its text form, as for pings, and casts the procedure's result to
        /// BounceMarkEpopSwapOutStatus; OkGeneral only means the query ran.
        /// </summary>
        public BounceUpdateRequest GetEpopDisplayCheckerBoardStatus(int epop_update_handle, ref BounceMarkEpopSwapOutStatus status)
        {
            BounceUpdateRequest ret = BounceUpdateRequest.Undefined;
            status = BounceMarkEpopSwapOutStatus.Unknown;
            DbCommand cmd = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "BounceAPI_EpopDisplayCheckerBoardStatus";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.Add(db.AddParameter(cmd, "@update_tag", DbType.String, UpdateTagSize, epop_update_handle.ToString()));
                cmd.Parameters.Add(db.AddReturnParameter(cmd, "@result", DbType.Int32));

                cmd.ExecuteNonQuery();

                status = (BounceMarkEpopSwapOutStatus)cmd.Parameters["@result"].Value;

                ret = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("GetEpopDisplayCheckerBoardStatus() -> {0}", ex.Message));
                ret = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }

        /// <summary>
        /// Central path for image updates. It rejects pages above MaxPagesSupported with an alert,
        /// resolves the product (creating it when allowed), lets ProductImageCollection check sizes
        /// and formats, loads the images, and then inserts a full update, inserts an update reusing
        /// the current image set when every image is a duplicate but some EPOP still needs it, or
        /// reports that nothing was needed. Exceptions are logged and leave the result Undefined;
        /// timing and database statistics are logged on every exit.
        /// </summary>
        private BounceUpdateRequest  UpdateProductImageInternal(
            List<BounceImageInternal> update_images, 
            string external_product_id, 
            BounceUpdatePriority priority, 
            UpdateMode update_mode, 
            string update_tag,
            bool force_update,
            string dr_template_name,
            ref int update_handle)
        {
            Stopwatch watch = new System.Diagnostics.Stopwatch();
            watch.Start();            

            BounceUpdateRequest result = BounceUpdateRequest.Undefined;
            ProductExistsResult pres = ProductExistsResult.Undefined;            
            int image_id = -1;

            try
            {

                Logger.Instance.appendInfo(
                    "UpdateProductImageInternal(): external_product_id = " + external_product_id +
                    " , update_tag = " + update_tag +
                    " , update_mode = " + update_mode +
                    ", #images = " + update_images.Count);

                // The page is compared as its integer; with MaxPagesSupported 3, page Four is
                // rejected and a license alert row is inserted on every such request.
                if ((int)update_mode.page > MaxPagesSupported)
                {
                    result = BounceUpdateRequest.FailedPageNotSupportedBySystem;
                    Logger.Instance.appendError("UpdateProductImageInternal(): ret = " + result);


                    AlertDefinitions.AlertType atype = AlertDefinitions.AlertType.LicenseDoesNotSupportPage;
                    AlertDefinitions.AlertLevel alevel = AlertDefinitions.AlertLevel.Warning;
                    string adesc = String.Format("Pages up to and including {0} are supported by the license key", License.MaxSupportedPages);
                    string amessage = "SYS_ALERT_LICENSE_DOES_NOT_SUPPORT_PAGE_USE";
                    string[] amessageArgs = { License.MaxSupportedPages.ToString() };
                    Alerts.InsertAlert(atype, alevel, adesc, null, amessage, amessageArgs);
                }
                else
                {
                    // allow_creation is true here: a missing product may be created when
                    // AutoProductCreation is on, and pres tells InsertProductUpdateRequest which
                    // of the two happened.
                    pres = ProductExists(external_product_id, out image_id, true);
                    if (pres == ProductExistsResult.OK_Existed ||
                        pres == ProductExistsResult.OK_Created)
                    {
                        ProductImageCollection pic;

                        pic = new ProductImageCollection(external_product_id, image_id, update_images, update_mode.page, update_mode.show, 
                            force_update, SystemAllowDuplicateImageUpdates);

                        if (pic.images_valid == ProductImageCollection.ImageCheckRes.ImageOK)
                        {
                            BounceUpdateRequest ls_ret = pic.LoadImages(update_images);

                            if (ls_ret == BounceUpdateRequest.OkGeneral) // files have (possibly) changed so insert a proper update
                            {
                                result = InsertProductUpdateRequest(external_product_id, image_id, pic, update_mode, pres, update_tag, priority, dr_template_name, ref update_handle);                                    
                            }
                            else if (ls_ret == BounceUpdateRequest.OkImageDisplayedNoUpdate) // files are all duplicates - check whether any epop still needs the update
                            {
                                // get the image handle for CURRENT images and match them with the incoming images
                                if (DuplicateProductImageUpdate_NumEPOPsRequiringUpdate(image_id, pic.CurrentProductImageSet, update_mode) > 0)
                                {
                                    // Duplicate images reuse pic.CurrentProductImageSet as the
                                    // image set id instead of storing a new collection row; a
                                    // positive new handle gives OkImageDisplayedIntelligentUpdate.
                                    result = InsertProductUpdateRequest(external_product_id, image_id, pic.CurrentProductImageSet, update_mode, update_tag, priority, dr_template_name, ref update_handle);                                    
                                }
                                else
                                {
                                    // No EPOP needs the existing set, so OkImageDisplayedNoUpdate
                                    // is returned and update_handle is left as the caller passed
                                    // it.
                                    result = ls_ret;
                                }
                            }
                            else
                            {
                                // Any other LoadImages result, including a failure code, is
                                // reported as FailedToLoadImage.
                                result = BounceUpdateRequest.FailedToLoadImage;
                            } 
                        }
                        else if (pic.images_valid == ProductImageCollection.ImageCheckRes.ImageSizeInvalid)
                        {
                            // ProductImageCollection found an image whose size matches no
                            // supported display; nothing is written.
                            result = BounceUpdateRequest.FailedInvalidImageSize;
                            Logger.Instance.appendError("UpdateProductImageInternal(): ret = " + result);                            
                        }
                        else
                        {
                            result = BounceUpdateRequest.FailedInvalidImageFormat;
                            Logger.Instance.appendError("UpdateProductImageInternal(): ret = " + result);                            
                        }
                    }
                    else
                    {
                        result = BounceUpdateRequest.FailedProductNotInDatabase;
                        Logger.Instance.appendError("UpdateProductImageInternal(): ret = " + result);                        
                    }                    
                }
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError(String.Format("UpdateProductImageInternal() -> {0}", ex.Message));
            }

            // A new Database object is created only to log connection statistics, outside the try,
            // so an exception there reaches the caller's try in the public overload.
            Database db = new Database();
            db.LogDatabaseStats();

            watch.Stop();
            TimeSpan ts = watch.Elapsed;
            string elapsedTime = String.Format("{0:00}:{1:00}:{2:00}.{3:000}",
                ts.Hours, ts.Minutes, ts.Seconds, ts.Milliseconds);
            Logger.Instance.appendInfo(String.Format("UpdateProductImageInternal() -> {0} | ret = {1}", elapsedTime, result));            

            return result;
        }

        /// <summary>
        /// Example: 3.0 gives Good, 2.4 gives Poor, and exactly -1 gives "n/a" with Unknown. Every
        /// other value below 2.5, including those below -1, counts as Poor; only the exact value -1
        /// is treated as no reading.
        /// </summary>
        EpopBatteryHealth ConvertBatteryVoltage(Double voltage, out string display_string)
        {
            EpopBatteryHealth bh = EpopBatteryHealth.Unknown;
            if (voltage >= 2.5)
            {
                display_string = "Good";
                bh = EpopBatteryHealth.Good;
            }
            else if (voltage == -1)
            {
                display_string = "n/a";
            }
            else
            {
                display_string = "Poor";
                bh = EpopBatteryHealth.Poor;
            }
            return bh;
        }

        /// <summary>
        /// Checks, in order, that the product exists (never created here), has at least one
        /// assigned EPOP and has a valid image set on the page, then checks the page limit, and
        /// finally inserts a display request for that image set. The first failing check decides
        /// the result, so a product with no EPOPs reports FailedProductHasNoEpops even if its page
        /// is also invalid.
        /// </summary>
        private BounceUpdateRequest ShowProductImageInternal(
            string external_product_id,
            Page page,
            BounceUpdatePriority priority,
            string update_tag,
            ref int update_handle)
        {
            BounceUpdateRequest result = BounceUpdateRequest.FailedInternalFault;

            System.Diagnostics.Stopwatch watch = new System.Diagnostics.Stopwatch();
            watch.Start();
            int an_id = -1;
            int imageset = -1;

            Logger.Instance.appendInfo(
                "ShowProductImageInternal(): external_product_id = " + external_product_id +
                " , page = " + page +
                " , priority = " + priority +
                " , update_tag = " + update_tag);

            if (ProductExists(external_product_id, out an_id, false) == ProductExistsResult.OK_Existed)
            {
                if (ProductHasEpops(an_id))
                {
                    // PageValid returns the image set id, or 0 for an invalid page or an error;
                    // only a positive id continues.
                    if ((imageset = PageValid(an_id, page)) > 0)
                    {
                        // The page limit is checked only after the product and page lookups, so an
                        // over-limit page on a product without EPOPs reports the EPOP failure
                        // rather than the page failure.
                        if ((int)page > MaxPagesSupported)
                        {
                            result = BounceUpdateRequest.FailedPageNotSupportedBySystem;

                            AlertDefinitions.AlertType atype = AlertDefinitions.AlertType.LicenseDoesNotSupportPage;
                            AlertDefinitions.AlertLevel alevel = AlertDefinitions.AlertLevel.Warning;
                            string adesc = String.Format("Pages up to and including {0} are supported by the license key", License.MaxSupportedPages);
                            string amessage = "SYS_ALERT_LICENSE_DOES_NOT_SUPPORT_PAGE_USE";
                            string[] amessageArgs = { License.MaxSupportedPages.ToString() };
                            Alerts.InsertAlert(atype, alevel, adesc, null, amessage, amessageArgs);
                        }
                        else
                        {
                            UpdateMode update_mode;
                            update_mode.page = page;
                            update_mode.show = true;
                            // show is set to true for the mode, and InsertShowProductImageRequest
                            // writes show_update 1 regardless.
                            result = InsertShowProductImageRequest(external_product_id, an_id, update_mode, update_tag, priority, imageset, ref update_handle);
                        }
                    }
                    else
                    {
                        result = BounceUpdateRequest.FailedPageHasBeenInvalidated;
                    }
                }
                else
                {
                    result = BounceUpdateRequest.FailedProductHasNoEpops;
                }
            }
            else
            {
                result = BounceUpdateRequest.FailedProductNotInDatabase;
            }

            watch.Stop();
            TimeSpan ts = watch.Elapsed;
            string elapsedTime = String.Format("{0:00}:{1:00}:{2:00}.{3:000}",
                ts.Hours, ts.Minutes, ts.Seconds, ts.Milliseconds);
            Logger.Instance.appendInfo("ShowProductImageInternal() -> " + elapsedTime);

            return result;
        }

        /// <summary>
        /// Counts assigned_display_tbl rows for the product whatever the display's configured
        /// state; errors return false, the same as no EPOPs.
        /// </summary>
        private bool ProductHasEpops(int product_id)
        {
            bool ret = false;
            DbCommand cmd = null;
            Database db = null;
            try
            {
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText = "SELECT COUNT(*) FROM assigned_display_tbl WHERE product_id = @p_product_id";
                    cmd.Parameters.Add(db.AddParameter(cmd, "p_product_id", DbType.Int32, product_id));
                    int eCount = Convert.ToInt32(cmd.ExecuteScalar());
                    if (eCount > 0)
                    {
                        ret = true;
                    }
                    else
                    {
                        Logger.Instance.appendInfo("ProductHasEpops(): No epops found, ret = " + ret);
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("ProductHasEpops(): ret = " + ret + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }

            return ret; 
        }

        /// <summary>
        /// Reuses the id of an application already registered under the same name; otherwise
        /// inserts one and reads its id back by name. Only an id greater than 1 replaces the static
        /// ApplicationId, so a new registration never takes id 1 and the default stays in use when
        /// the read-back fails.
        /// </summary>
        private void RegisterApplication(string app_name)
        {
            try
            {
                Logger.Instance.appendInfo("RegisterApplication(): app_name = " + app_name);

                DbCommand cmd = null;
                Database db = null;

                int app_id = ApplicationAlreadyRegistered(app_name);
                if (app_id == -1)
                {
                    try
                    {
                        db = new Database();
                        db.InitialiseDbConnection(ref cmd);
                        cmd.CommandText = "INSERT INTO application_tbl (name) VALUES (@p_app_name)";
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_app_name", DbType.String, 50, app_name));
                        // The connection is closed after the insert and the same Database object
                        // is reinitialised for the lookup; the finally closes whichever connection
                        // is open last.
                        int rows_inserted = cmd.ExecuteNonQuery();
                        if (db != null)
                        {
                            db.Close();
                        }

                        if (rows_inserted > 0)
                        {
                            db.InitialiseDbConnection(ref cmd);
                            cmd.CommandText = "SELECT application_id FROM application_tbl WHERE [name] = @p_app_name";
                            cmd.Parameters.Add(db.AddParameter(cmd, "@p_app_name", DbType.String, 50, app_name));
                            // ExecuteScalar returns the first column of the first row, so if
                            // several rows share the name the first one returned is used.
                            int _id = (int)cmd.ExecuteScalar();
                            if (_id > 1)
                            {
                                Logger.Instance.appendInfo("Application " + app_name + " successfully registered");
                                ApplicationId = _id;
                            }
                            else
                            {
                                Logger.Instance.appendWarn("RegisterApplication(): Unable to get application_id (will use default) = " + _id);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        _last_sql_error = ex.Message;
                        Logger.Instance.appendError("RegisterApplication(): _last_sql_error = " + _last_sql_error);
                    }
                    finally
                    {
                        if (db != null)
                        {
                            db.Close();
                        }
                    }
                }
                else
                {
                    // An already registered name takes its stored id, including 1, unlike the
                    // new-registration path above.
                    ApplicationId = app_id;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Tries the name lookup up to five times (i is 0 to 4 before each increment), sleeping 5
        /// seconds after every failure, so an unreachable database delays construction by about 25
        /// seconds plus connection timeouts. Returns the stored id, or -1 when the name is absent
        /// or every attempt failed.
        /// </summary>
        private int ApplicationAlreadyRegistered(string app_name)
        {
            int ret = -1;

            int i = 0;
            while (i++ < 5)
            {
                try
                {
                    Logger.Instance.appendInfo("ApplicationAlreadyRegistered(): app_name = " + app_name);
                    DbCommand cmd = null;
                    DbDataReader dr = null;
                    Database db = null;
                    try
                    {
                        db = new Database();
                        db.InitialiseDbConnection(ref cmd);
                        cmd.CommandText = "SELECT application_id FROM application_tbl WHERE name = @p_name";
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_name", DbType.String, 50, app_name));
                        dr = cmd.ExecuteReader();
                        if (dr.Read())
                        {
                            ret = (int)dr["application_id"];

                            Logger.Instance.appendInfo("Application " + app_name + " is already registered");
                        }
                        else
                        {
                            Logger.Instance.appendInfo("Application " + app_name + " is not currenlty registered");
                        }
                        if (dr != null)
                        {
                            dr.Close();
                        }
                        if (db != null)
                        {
                            db.Close();
                        }

                        // The loop ends after any query that ran, whether or not the name was
                        // found; only exceptions lead to another attempt.
                        break;
                    }
                    catch (Exception ex)
                    {
                        _last_sql_error = ex.Message;
                        Logger.Instance.appendError("ApplicationAlreadyRegistered(): _last_sql_error = " + _last_sql_error);

                        if (dr != null)
                        {
                            dr.Close();
                        }
                        if (db != null)
                        {
                            db.Close();
                        }

                        Thread.Sleep(5000);
                    }
                }
                catch
                {
                }
            }

            return ret;
        }

        /// <summary>
        /// Deletes the application row only for ids above 1, so the default application 1 is never
        /// removed; the static ApplicationId itself keeps its value.
        /// </summary>
        private void UnRegisterApplication()
        {
            try
            {
                Logger.Instance.appendInfo("UnRegisteredApplication(): ApplicationId = " + ApplicationId);

                DbCommand cmd = null;
                Database db = null;
                if (ApplicationId > 1)
                {
                    try
                    {
                        db = new Database();
                        db.InitialiseDbConnection(ref cmd);
                        cmd.CommandText = "DELETE FROM application_tbl WHERE application_id = @p_application_id";
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_application_id", DbType.Int32, ApplicationId));
                        cmd.ExecuteNonQuery();
                    }
                    catch (Exception ex)
                    {
                        _last_sql_error = ex.Message;
                        Logger.Instance.appendError("UnRegisteredApplication(): _last_sql_error = " + _last_sql_error);
                    }
                    finally
                    {
                        if (db != null)
                        {
                            db.Close();
                        }
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Looks the product up by external id and returns its key through product_id, which is -1
        /// unless found or created. Creation happens only when both allow_creation and
        /// AutoProductCreation are set; a lookup error is reported as Failed_NotFound, the same as
        /// a missing product.
        /// </summary>
        private ProductExistsResult ProductExists(string external_product_id, out int product_id, Boolean allow_creation)
        {
            ProductExistsResult ret = ProductExistsResult.Undefined;
            product_id = -1;

            try
            {
                DbCommand cmd = null;
                Database db = null;
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText = "SELECT product_id FROM product_tbl WHERE externalIdentifier=@p_external_product_id";
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_external_product_id", System.Data.DbType.String, ProductInterface.ProductIIDSize, external_product_id));
                    int? _product_id = (int?)cmd.ExecuteScalar();

                    // The lookup connection is closed before any creation, because
                    // CreateProductAutomatically opens its own.
                    if (db != null)
                    {
                        db.Close();
                    }

                    if (_product_id.HasValue)
                    {
                        ret = ProductExistsResult.OK_Existed;
                        product_id = Convert.ToInt32(_product_id);
                    }
                    else if (allow_creation && AutoProductCreation)
                    {
                        int cpa_id = CreateProductAutomatically(external_product_id);
                        if (cpa_id != -1)
                        {
                            product_id = cpa_id;
                            ret = ProductExistsResult.OK_Created;                            
                        }
                        else
                        {
                            ret = ProductExistsResult.Failed_NotCreated;
                            Logger.Instance.appendError("ProductExists(): res = " + ret);
                        }
                    }
                    else
                    {
                        ret = ProductExistsResult.Failed_NotFound;
                        Logger.Instance.appendError("ProductExists(): res = " + ret);
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    ret = ProductExistsResult.Failed_NotFound;
                    Logger.Instance.appendError("ProductExists(): res = " + ret + " , _last_sql_errror = " + _last_sql_error);
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }

            return ret;
        }

        /// <summary>
        /// Inserts a product with only its external id and reads the new key with SCOPE_IDENTITY in
        /// the same batch. SCOPE_IDENTITY comes back as a decimal, hence Convert.ToInt32; a
        /// non-positive id or any error returns -1.
        /// </summary>
        private int CreateProductAutomatically(string external_product_id)
        {
            int ret = -1;
            try
            {
                Logger.Instance.appendInfo("CreateProductAutomatically(): external_product_id = " + external_product_id);

                DbCommand cmd = null;
                Database db = null;
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText = "INSERT INTO product_tbl (externalIdentifier) VALUES (@p_externalIdentifier); SELECT SCOPE_IDENTITY()";
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_externalIdentifier", DbType.String, ProductInterface.ProductIIDSize, external_product_id));

                    int id = Convert.ToInt32(cmd.ExecuteScalar());
                    if (id > 0)
                    {
                        ret = id;
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("CreateProductAutomatically(): _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }

            return ret;
        }

        /// <summary>
        /// Decides what to do with a validated image collection from the number of configured EPOPs
        /// on the product. With none it may assign one automatically and carry on; failing that,
        /// with AutoProductCreation it only stores the image set on the page
        /// (OkImageStoredNoUpdate), and without it fails. With EPOPs it stores the collection and
        /// calls BounceAPI_ProductUpdateRequest, whose row count chooses between a queued update
        /// and a stored image only.
        /// </summary>
        private BounceUpdateRequest InsertProductUpdateRequest(
            string external_product_id, 
            int product_id, 
            ProductImageCollection image_collection, 
            UpdateMode update_mode, 
            ProductExistsResult pres, 
            string update_tag, 
            BounceUpdatePriority priority,             
            string dr_template_name,
            ref int up_handle)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            bool assigned_to_epop = false;
            bool product_created = (pres == ProductExistsResult.OK_Created ? true : false);

            int db_image_collection_id = -1;

            // The template name is passed to sized string parameters, so null is replaced by an
            // empty string first.
            if (dr_template_name == null)
            {
                dr_template_name = "";
            }

            try
            {
                Database db = null;
                DbDataReader dr = null;
                DbCommand cmd = null;

                try
                {
                    // A count of -1 from a query error matches neither the zero branch nor the
                    // positive branch below, so the method then returns Undefined without storing
                    // anything.
                    int epop_count = GetNumberOfConfiguredEpopsAssignedToProduct(external_product_id);
                    if (epop_count == 0)
                    {
                        if (AutoEpopAssigment)
                        {
                            // On success assigned_to_epop is set and control falls through to the
                            // normal update path below.
                            if (AssignEpopAutomatically(external_product_id))
                            {
                                assigned_to_epop = true;
                            }
                            else
                            {
                                // Auto-assignment found nothing: with AutoProductCreation the
                                // image set is still stored and made the page's image set, without
                                // queuing an update.
                                if (AutoProductCreation)
                                {
                                    bool opres = AssignImageCollectionToProduct(external_product_id, product_id, image_collection, update_mode, dr_template_name, ref db_image_collection_id);                                    

                                    if (opres)                                    
                                    {
                                        if (UpdateProductPageImageSet(product_id, update_mode, db_image_collection_id, dr_template_name, update_tag))
                                        {
                                            result = BounceUpdateRequest.OkImageStoredNoUpdate;
                                        }
                                        else
                                        {
                                            result = BounceUpdateRequest.FailedDatabaseAccess;                                            
                                        }
                                    }
                                    else
                                    {
                                        // Storing the collection failed on this path, but the code
                                        // reported is FailedNoEpopsToAssign, the same as when
                                        // AutoProductCreation is off.
                                        result = BounceUpdateRequest.FailedNoEpopsToAssign;
                                        Logger.Instance.appendWarn("InsertProductUpdateRequest(): ret = " + result);
                                    }
                                }
                                else
                                {
                                    result = BounceUpdateRequest.FailedNoEpopsToAssign;
                                    Logger.Instance.appendWarn("InsertProductUpdateRequest(): ret = " + result);
                                }

                                return result;
                            }
                        }
                        else
                        {
                            // Without auto-assignment a product that has no configured EPOPs
                            // either just keeps the image set (AutoProductCreation on) or fails
                            // with FailedProductHasNoEpops.
                            if (AutoProductCreation)
                            {
                                bool opres = AssignImageCollectionToProduct(external_product_id, product_id, image_collection, update_mode, dr_template_name, ref db_image_collection_id);
                                if (opres)
                                {
                                    if (UpdateProductPageImageSet(product_id, update_mode, db_image_collection_id, dr_template_name, update_tag))
                                    {
                                        result = BounceUpdateRequest.OkImageStoredNoUpdate;
                                    }
                                    else
                                    {
                                        result = BounceUpdateRequest.FailedDatabaseAccess;                                            
                                    }
                                }
                                else
                                {
                                    result = BounceUpdateRequest.FailedDatabaseAccess;
                                }
                            }
                            else
                            {
                                result = BounceUpdateRequest.FailedProductHasNoEpops;
                            }

                            return result;
                        }
                    }

                  

                    // Reached when configured EPOPs exist or one was just assigned automatically.
                    if (epop_count > 0 || assigned_to_epop)
                    {
                        
                        bool its_ok = AssignImageCollectionToProduct(external_product_id, product_id, image_collection, update_mode, dr_template_name, ref db_image_collection_id);
                        if (its_ok)
                        {
                            db = new Database();
                            db.InitialiseDbConnection(ref cmd);

                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.CommandText = "BounceAPI_ProductUpdateRequest";

                            cmd.Parameters.Add(db.AddParameter(cmd, "@product_id", DbType.Int32, product_id));
                            cmd.Parameters.Add(db.AddParameter(cmd, "@application_id", DbType.Int32, ApplicationId));
                            cmd.Parameters.Add(db.AddParameter(cmd, "@update_images_id", DbType.Int32, db_image_collection_id));
                            cmd.Parameters.Add(db.AddParameter(cmd, "@priority", DbType.Int32, Convert.ToInt32(priority)));
                            cmd.Parameters.Add(db.AddParameter(cmd, "@update_page", DbType.Int32, Convert.ToInt32(update_mode.page)));
                            cmd.Parameters.Add(db.AddParameter(cmd, "@update_tag", DbType.String, UpdateTagSize, update_tag));
                            // show is converted to 1 or 0 here; GetProductJobType later reads
                            // show_update 1 as a displayed update and anything else as a download.
                            cmd.Parameters.Add(db.AddParameter(cmd, "@show_update", DbType.Int32, Convert.ToInt32(update_mode.show)));
                            cmd.Parameters.Add(db.AddParameter(cmd, "@template_name", DbType.String, 125, dr_template_name));
                            cmd.Parameters.Add(db.AddReturnParameter(cmd, "@update_handle", DbType.Int32));

                            int num_rows_inserted = cmd.ExecuteNonQuery();
                            // The handle is read from the return-value parameter, which is filled
                            // only after ExecuteNonQuery completes.
                            int update_handle = (int)cmd.Parameters["@update_handle"].Value;

                            // ExecuteNonQuery counts rows touched by the procedure: more than one
                            // is treated as an update queued and the handle is passed back,
                            // exactly one as image stored only, and zero as a failure that is
                            // logged and left Undefined.
                            if (num_rows_inserted > 1)
                            {
                                up_handle = update_handle;
                                // Example: product created automatically and EPOP assigned
                                // automatically gives OkUpdateQueued_APC_EAA; EPOP assigned but
                                // product already existing gives OkUpdateQueued_EAA; neither gives
                                // OkUpdateQueued.
                                if (assigned_to_epop && product_created != false)
                                {
                                    result = BounceUpdateRequest.OkUpdateQueued_APC_EAA;
                                }
                                else if (assigned_to_epop && product_created == false)
                                {
                                    result = BounceUpdateRequest.OkUpdateQueued_EAA;
                                }
                                else
                                {
                                    result = BounceUpdateRequest.OkUpdateQueued;
                                }
                            }
                            else if(num_rows_inserted == 1)
                            {
                                result = BounceUpdateRequest.OkImageStoredNoUpdate;
                            }
                            else
                            {
                                Logger.Instance.appendError(String.Format("InsertProductUpdateRequest(): unable to get update handle {0}, insert failed", num_rows_inserted));
                            }
                        }
                        else
                        {
                            Logger.Instance.appendError("InsertProductUpdateRequest(): Failed to assign image collection to product");
                            result = BounceUpdateRequest.FailedToLoadImage;
                        }
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    
                    result = BounceUpdateRequest.FailedDatabaseAccess;

                    Logger.Instance.appendError("InsertProductUpdateRequest(): ret = " + result + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (dr != null)
                    {
                        dr.Close();
                    }
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }

            return result;
        }

        /// <summary>
        /// Asks the procedure how many EPOPs of the product still need this existing image set for
        /// the page and show mode. Errors return 0, which the caller treats as no update needed.
        /// </summary>
        private int DuplicateProductImageUpdate_NumEPOPsRequiringUpdate(int product_id, int api_product_update_images_id, UpdateMode update_mode)
        {
            int res = 0;
            DbCommand cmd = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = "DuplicateProductImageUpdate_NumEPOPsRequiringUpdate";

                cmd.Parameters.Add(db.AddParameter(cmd, "@product_id", DbType.Int32, product_id));
                cmd.Parameters.Add(db.AddParameter(cmd, "@update_images_id", DbType.Int32, api_product_update_images_id));
                cmd.Parameters.Add(db.AddParameter(cmd, "@update_page", DbType.Int32, Convert.ToInt32(update_mode.page)));
                cmd.Parameters.Add(db.AddParameter(cmd, "@show_update", DbType.Int32, Convert.ToInt32(update_mode.show)));
                cmd.Parameters.Add(db.AddReturnParameter(cmd, "@need_updating", DbType.Int32));

                cmd.ExecuteNonQuery();

                res = (int)cmd.Parameters["@need_updating"].Value;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError(String.Format("DuplicateProductImageUpdate_NumEPOPsRequiringUpdate(): last_sql_error = {0}", last_sql_error));
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return res;
        }

        /// <summary>
        /// Inserts an update row that reuses an existing image set id, so no image collection row
        /// is written. A positive SCOPE_IDENTITY becomes the handle with
        /// OkImageDisplayedIntelligentUpdate; otherwise the result stays Undefined and up_handle is
        /// unchanged.
        /// </summary>
        private BounceUpdateRequest InsertProductUpdateRequest(string external_product_id, int product_id, int api_product_update_images_id, 
            UpdateMode update_mode, string update_tag, BounceUpdatePriority priority, string dr_template_name, ref int up_handle)
        {
            Logger.Instance.appendInfo(
                "InsertProductUpdateRequest(): external_product_id = " + external_product_id +
                " , product_id " + product_id +
                " , update_mode = " + update_mode +
                " , update_tag = " + update_tag +
                " , priority = " + priority +
                " , template_name = " + dr_template_name);

            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            if (dr_template_name == null)
            {
                dr_template_name = "";
            }

            DbCommand cmd = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);
                cmd.CommandText = "INSERT INTO api_product_update_tbl (product_id, application_id, update_images_id, priority, update_tag, update_page, show_update, template_name) VALUES(@p_product_id, @p_application_id , @p_update_images_id, @p_priority, @p_update_tag, @p_update_page, @p_show_update, @p_template_name);SELECT SCOPE_IDENTITY()";
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_product_id", DbType.Int32, product_id));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_application_id", DbType.Int32, ApplicationId));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_images_id", DbType.Int32, api_product_update_images_id));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_priority", DbType.Int32, Convert.ToInt32(priority)));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_tag", DbType.String, UpdateTagSize, update_tag));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_page", DbType.Int32, Convert.ToInt32(update_mode.page)));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_show_update", DbType.Int32, Convert.ToInt32(update_mode.show)));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_template_name", DbType.String, 125, dr_template_name));



                int new_up_handle = Convert.ToInt32(cmd.ExecuteScalar());
                if (new_up_handle > 0)
                {
                    up_handle = new_up_handle;
                    Logger.Instance.appendInfo("InsertProductUpdateRequest() -> OkImageDisplayedIntelligentUpdate");
                    result = BounceUpdateRequest.OkImageDisplayedIntelligentUpdate; 
                }
                else
                {
                    Logger.Instance.appendInfo(String.Format("InsertProductUpdateRequest(): All curent images are being displayed, no update required: {0}", up_handle));
                }
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;

                result = BounceUpdateRequest.FailedDatabaseAccess;

                Logger.Instance.appendError("InsertProductUpdateRequest(): ret = " + result + " , _last_sql_error = " + _last_sql_error);
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Inserts a display-only row: show_update is always 1 and cAction is EpopDisplayImage,
        /// pointing at the image set found by PageValid. A positive new id becomes the handle with
        /// OkUpdateQueued; otherwise the result stays Undefined and the error is logged.
        /// </summary>
        private BounceUpdateRequest InsertShowProductImageRequest(
            string external_product_id,
            int product_id,
            UpdateMode update_mode,
            string update_tag,
            BounceUpdatePriority priority,
            int image_set,
            ref int up_handle)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            try
            {
                DbCommand cmd = null;
                Database db = null;
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);

                    cmd.CommandText = "INSERT INTO api_product_update_tbl (product_id, application_id, priority, update_tag, update_page, show_update, cAction, update_images_id) VALUES(@p_product_id, @p_application_id , @p_priority, @p_update_tag, @p_update_page, @p_show_update, @p_cAction, @p_update_images_id); SELECT SCOPE_IDENTITY()";

                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_product_id", DbType.Int32, product_id));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_application_id", DbType.Int32, ApplicationId));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_tag", DbType.String, UpdateTagSize, update_tag));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_page", DbType.Int32, Convert.ToInt32(update_mode.page)));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_show_update", DbType.Int32, 1));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_priority", DbType.Int32, Convert.ToInt32(priority)));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_cAction", DbType.Int32, (int)SystemInterface.InternalcActions.EpopDisplayImage));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_images_id", DbType.Int32, image_set));

                    int new_up_handle = Convert.ToInt32(cmd.ExecuteScalar());
                    if (new_up_handle > 0)
                    {
                        up_handle = new_up_handle;
                        result = BounceUpdateRequest.OkUpdateQueued;
                    }
                    else
                    {
                        Logger.Instance.appendError("InsertShowProductImageRequest(): unable to get update handle (" + new_up_handle + ")");
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;

                    result = BounceUpdateRequest.FailedDatabaseAccess;

                    Logger.Instance.appendError("InsertShowProductImageRequest(): ret = " + result + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }

            return result;
        }

        /// <summary>
        /// Counts displays assigned to the product whose configured column is 2; displays in any
        /// other state are ignored. Returns -1 on error.
        /// </summary>
        private int GetNumberOfConfiguredEpopsAssignedToProduct(string product_external_identifier)
        {
            int count = -1;
            try
            {
                DbCommand cmd = null;
                Database db = null;
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText = "SELECT COUNT(*) FROM assigned_display_tbl " +
                                        "LEFT JOIN product_tbl ON assigned_display_tbl.product_id = product_tbl.product_id " +
                                        "LEFT JOIN display_tbl ON assigned_display_tbl.display_id = display_tbl.display_id " +
                                        "WHERE product_tbl.externalIdentifier = @p_external_product_identifier AND display_tbl.configured = 2";
                    cmd.Parameters.Add(db.AddParameter(cmd, "@p_external_product_identifier", DbType.String, ProductInterface.ProductIIDSize, product_external_identifier));

                    // COUNT(*) comes back as an int, which is why the direct unboxing cast works.
                    count = (int)cmd.ExecuteScalar();
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("GetNumberOfConfiguredEpopsAssignedToProduct(): _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (db != null)
                    {
                        db.Close();
                    }

                }
            }
            catch
            {
            }

            return count;
        }

        /// <summary>
        /// Assigns at most one display: TOP(1) picks any display without an assignment row, paired
        /// with the product matched by external id, whatever that display's configured state.
        /// Returns true when a row was inserted. The flag and unassigned-count checks come first;
        /// an error count of -1 is not 0, so the insert is still attempted.
        /// </summary>
        private bool AssignEpopAutomatically(string external_product_id)
        {           
            try
            {
                Logger.Instance.appendInfo("AssignEpopAutomatically(): external_product_id = " + external_product_id);

                DbCommand cmd = null;
                Database db = null;
                try
                {
                    if (AutoEpopAssigment == false) // is AutoEpopAssignment true?
                    {
                        Logger.Instance.appendWarn("AssignEpopAutomatically(): AutoEpopAssignment is set to FALSE");
                        return false;
                    }

                    if (GetNumberOfUnassignedEpops() == 0) // are there any unassigned epops?
                    {
                        Logger.Instance.appendWarn("AssignEpopAutomatically(): No unassigned epops to assign");
                        return false;
                    }
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText = "INSERT INTO assigned_display_tbl (display_id, product_id) (SELECT TOP(1) display_tbl.display_id AS display_id, product_tbl.product_id AS product_id FROM display_tbl, product_tbl WHERE display_tbl.display_id NOT IN (SELECT display_id FROM assigned_display_tbl) AND product_tbl.externalIdentifier=@p_product_external_identifier)";
                    cmd.Parameters.Add(db.AddParameter(cmd, "p_product_external_identifier", DbType.String, ProductInterface.ProductIIDSize, external_product_id));
                    int rows_inserted = cmd.ExecuteNonQuery();
                    if (db != null)
                    {
                        db.Close();
                    }
                    // A count of 1 converts to true and 0 to false.
                    return Convert.ToBoolean(rows_inserted);
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("AssignEpopAutomatically(): _last_sql_error = " + _last_sql_error);

                    if (db != null)
                    {
                        db.Close();
                    }
                }

                return false;
            }
            catch
            {
            }

            return false;
        }

        /// <summary>
        /// Stores one image set row holding, for each display size, the database index of its
        /// image, plus the show flag, page and template, and returns the new id through
        /// image_collection_id. Retries up to five times when the error message contains
        /// "deadlocked", sleeping one second each time; any other error stops at once. A
        /// non-positive id without an error also runs the loop again.
        /// </summary>
        private bool AssignImageCollectionToProduct(
            string external_product_id, 
            int product_id, 
            ProductImageCollection image_collection, 
            UpdateMode um, 
            string template_name,
            ref int image_collection_id)
        {
            bool ret = false;
            Boolean displayed = um.show;

            try
            {
                Logger.Instance.appendInfo(String.Format("AssignImageCollectionToProduct(): product_id = {0}, um = {1}", external_product_id, um));

                DbCommand cmd = null;
                Database db = null;
                int retry_idx = 0;

                const int MaxRetries = 5;
                

                while (++retry_idx <= MaxRetries)
                {
                    try
                    {
                        db = new Database();
                        db.InitialiseDbConnection(ref cmd);

                        cmd.CommandText =
                            "INSERT INTO api_product_update_images_tbl (product_id, image_id_400x160, image_id_320x240, image_id_640x240, image_id_224x90, image_id_240x96, image_id_480x360, image_id_segSM, displayed, page, template_name ) " +
                            "SELECT product_id, " +
                            "image_id_400x160=@p_image_id_400x160, image_id_320x240=@p_image_id_320x240, image_id_640x240=@p_image_id_640x240, image_id_224x90=@p_image_id_224x90, image_id_240x96=@p_image_id_240x96, image_id_480x360=@p_image_id_480x360, image_id_segSM=@p_image_id_segSM, " +
                            "displayed=@p_displayed, page=@p_page, template_name=@p_template_name " +
                            "FROM product_tbl WHERE product_id = @p_product_id;SELECT SCOPE_IDENTITY()";

                        cmd.Parameters.Add(db.AddParameter(cmd, "p_product_id", DbType.Int32, product_id));
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_image_id_400x160", DbType.Int32, image_collection.GetImageDatabaseIndex(ProductImageCollection.DisplayType.epop400x160)));
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_image_id_320x240", DbType.Int32, image_collection.GetImageDatabaseIndex(ProductImageCollection.DisplayType.epop320x240)));
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_image_id_640x240", DbType.Int32, image_collection.GetImageDatabaseIndex(ProductImageCollection.DisplayType.epop640x240)));
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_image_id_224x90", DbType.Int32, image_collection.GetImageDatabaseIndex(ProductImageCollection.DisplayType.epop224x90)));
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_image_id_240x96", DbType.Int32, image_collection.GetImageDatabaseIndex(ProductImageCollection.DisplayType.epop240x96)));                        
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_image_id_480x360", DbType.Int32, image_collection.GetImageDatabaseIndex(ProductImageCollection.DisplayType.epop480x360)));
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_image_id_segSM", DbType.Int32, image_collection.GetImageDatabaseIndex(ProductImageCollection.DisplayType.epopSM)));
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_displayed", DbType.Int32, displayed));                        
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_page", DbType.Int32, um.page));
                        cmd.Parameters.Add(db.AddParameter(cmd, "p_template_name", DbType.String, 125, template_name));

                        // The INSERT ... SELECT copies product_id from product_tbl, so an unknown
                        // product inserts nothing and SCOPE_IDENTITY yields no positive id.
                        int res = Convert.ToInt32(cmd.ExecuteScalar());

                        if (res > 0)
                        {
                            image_collection_id = res;
                            ret = true;
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        _last_sql_error = ex.Message;
                        if (_last_sql_error.Contains("deadlocked"))
                        {
                            // After the fifth deadlock the message is logged and the loop still
                            // sleeps once more before ending with ret false.
                            if (retry_idx == MaxRetries)
                            {
                                Logger.Instance.appendError("AssignImageCollectionToProduct(): deadlock still detected after 5 retries - aborting attempt");
                            }
                            Thread.Sleep(1000);
                        }
                        else
                        {
                            Logger.Instance.appendError("AssignImageCollectionToProduct(): _last_sql_error = " + _last_sql_error);
                            break;
                        }
                    }
                    finally
                    {
                        if (db != null)
                        {
                            db.Close();
                        }
                    }
                }
            }
            catch
            {
            }

            return ret;
        }

        /// <summary>
        /// Counts displays that have no assignment row, configured or not; -1 on error.
        /// </summary>
        private int GetNumberOfUnassignedEpops()
        {
            int count = -1;

            try
            {
                DbCommand cmd = null;
                Database db = null;
                try
                {
                    db = new Database();

                    db.InitialiseDbConnection(ref cmd);

                    cmd.CommandText = "SELECT COUNT(*) FROM display_tbl WHERE display_id NOT IN (SELECT display_id FROM assigned_display_tbl)";
                    
                    count = (int)cmd.ExecuteScalar();
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("GetNumberOfUnassignedEpops(): _last_sql_error = " + _last_sql_error);

                }
                finally
                {
                    if (db != null)
                    {                        
                        db.Close();
                    }

                    Logger.Instance.appendError("GetNumberOfUnassignedEpops(): ueCount = " + count);

                }
            }
            catch
            {
            }

            return count;
        }

        /// <summary>
        /// Health check: returns true when a trivial query on system_tbl runs, whatever it returns,
        /// and false with the error stored otherwise.
        /// </summary>
        internal Boolean CurrentDbConnectionState()
        {
            Boolean ret = false;
            try
            {

                DbCommand cmd = null;
                Database db = null;

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText = "select installation_name from system_tbl";
                    cmd.ExecuteScalar();
                    ret = true;
                }
                catch (Exception ex)
                {
                    Logger.Instance.appendError("CurrentDbConnectionState(): Failed -> " + ex.Message);
                    _last_sql_error = ex.Message;
                }
                finally
                {
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }

            return ret;
        }

        /// <summary>
        /// Reads the duplicate-image policy and page limit from the system_tbl row with system_id 1
        /// into the static fields. If that row is missing or the read fails, the earlier values
        /// stay (initially true and 3), and a failure is recorded only in last_sql_error, without a
        /// log line.
        /// </summary>
        internal static void GetSystemSettings()
        {
            try
            {
                DbCommand cmd = null;
                DbDataReader dr = null;
                Database db = null;
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandText = "select allowDuplicateImageUpdates, maxPagesSupported from system_tbl WHERE system_id = 1";
                    dr = cmd.ExecuteReader();
                    if (dr.Read())
                    {
                        SystemAllowDuplicateImageUpdates = Convert.ToBoolean(dr["allowDuplicateImageUpdates"]);
                        // maxPagesSupported is unboxed as int, so a null or non-int column throws
                        // and leaves the earlier value in place.
                        MaxPagesSupported = (int) dr["maxPagesSupported"];

                        Logger.Instance.appendInfo(String.Format("GetSystemSettings() -> SystemAllowDuplicateImageUpdates = {0}, MaxPagesSupported = {1}", SystemAllowDuplicateImageUpdates, MaxPagesSupported));
                    }
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                }
                finally
                {
                    if (dr != null)
                    {
                        dr.Close();
                    }
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }
        }

        private void ShowCurrentStatus()
        {
        }


        /// <summary>
        /// Applies the same page-limit check and alert as single updates, then inserts one
        /// api_group_update_tbl row with group_type_id 2 for this application. Any positive row
        /// count means OkUpdateQueued; zero rows gives FailedInternalFault and an exception
        /// FailedDatabaseAccess.
        /// </summary>
        private BounceUpdateRequest RequestGroupUpdate(Page page, BounceUpdatePriority priority, string update_tag)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;
            Stopwatch watch = new System.Diagnostics.Stopwatch();
            watch.Start();

            try
            {
                Logger.Instance.appendInfo("RequestGroupUpdate(): page = " + page + "update_tag = " + update_tag);
                
                if ((int)page > MaxPagesSupported)
                {
                    result = BounceUpdateRequest.FailedPageNotSupportedBySystem;
                    Logger.Instance.appendWarn("RequestGroupUpdate(): ret = " + result);


                    AlertDefinitions.AlertType atype = AlertDefinitions.AlertType.LicenseDoesNotSupportPage;
                    AlertDefinitions.AlertLevel alevel = AlertDefinitions.AlertLevel.Warning;
                    string adesc = String.Format("Pages up to and including {0} are supported by the license key", License.MaxSupportedPages);
                    string amessage = "SYS_ALERT_LICENSE_DOES_NOT_SUPPORT_PAGE_USE";
                    string[] amessageArgs = { License.MaxSupportedPages.ToString() };
                    Alerts.InsertAlert(atype, alevel, adesc, null, amessage, amessageArgs);
                }
                else
                {
                    DbCommand cmd = null;
                    Database db = null;
                    try
                    {
                        db = new Database();
                        db.InitialiseDbConnection(ref cmd);
                        // The command timeout is raised to 300 seconds for this insert only.
                        cmd.CommandTimeout = 300;

                        cmd.CommandText = "INSERT INTO api_group_update_tbl (application_id, group_type_id, update_page, priority, update_tag) VALUES (@p_application_id, @p_group_type_id, @p_update_page, @p_priority, @p_update_tag)";

                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_application_id", DbType.Int32, ApplicationId));
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_group_type_id", DbType.Int32, 2));
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_page", DbType.Int32, Convert.ToInt32(page)));                        
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_priority", DbType.Int32, Convert.ToInt32(priority)));
                        cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_tag", DbType.String, UpdateTagSize, update_tag));

                        int rows_affected = cmd.ExecuteNonQuery();

                        if (rows_affected > 0)
                        {
                            result = BounceUpdateRequest.OkUpdateQueued;
                        }
                        else
                        {
                            result = BounceUpdateRequest.FailedInternalFault;
                            Logger.Instance.appendError("RequestGroupUpdate(): ret = " + result);
                        }
                    }
                    catch (Exception ex)
                    {
                        _last_sql_error = ex.Message;
                        Logger.Instance.appendError("RequestGroupUpdate(): _last_sql_error = " + _last_sql_error);
                        result = BounceUpdateRequest.FailedDatabaseAccess;
                    }
                    finally
                    {
                        if (db != null)
                        {
                            db.Close();
                        }
                    }
                }
            }
            catch
            {
            }

            watch.Stop();
            TimeSpan ts = watch.Elapsed;
            string elapsedTime = String.Format("{0:00}:{1:00}:{2:00}.{3:000}",
                ts.Hours, ts.Minutes, ts.Seconds, ts.Milliseconds);
            Logger.Instance.appendInfo("RequestGroupUpdate() -> " + elapsedTime);


            return result;
        }


        /// <summary>
        /// Calls the ProductPageValid procedure and returns its image set output. 0 covers both an
        /// invalid page and a database error, and callers only continue on a positive id.
        /// </summary>
        private int PageValid(int product_id, Page page)
        {
            int ret = 0;
            try
            {
                DbCommand cmd = null;
                Database db = null;
                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref cmd);
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "ProductPageValid";

                    cmd.Parameters.Add(db.AddParameter(cmd, "@product_id", DbType.Int32, product_id));
                    cmd.Parameters.Add(db.AddParameter(cmd, "@page", DbType.Int32, page));
                    cmd.Parameters.Add(db.AddReturnParameter(cmd, "@image_set", DbType.Int32));

                    cmd.UpdatedRowSource = UpdateRowSource.OutputParameters;

                    cmd.ExecuteNonQuery();

                    ret = (int)cmd.Parameters["@image_set"].Value;
                }
                catch (Exception ex)
                {
                    _last_sql_error = ex.Message;
                    Logger.Instance.appendError("PageValid(): _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (db != null)
                    {
                        db.Close();
                    }
                }
            }
            catch
            {
            }

            return ret;
        }



        /// <summary>
        /// Makes a stored image set the product's set for the page through a stored procedure; used
        /// when an image is kept but no EPOP update is queued. Returns true whenever the call ran
        /// without an exception, whatever it changed.
        /// </summary>
        private bool UpdateProductPageImageSet(int product_id, UpdateMode update_mode, int image_set_id, string template_name, string update_tag)
        {
            bool ret = false;
            DbCommand cmd = null;
            Database db = null;
            
            Logger.Instance.appendInfo(String.Format("UpdateProductPageImageSet() -> product_id = {0}, update_mode = {1} ", product_id, update_mode));

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = "UpdateProductPageImageSet_ImageSetUpdate";
                cmd.Parameters.Add(db.AddParameter(cmd, "@product_id", DbType.Int32, product_id));
                cmd.Parameters.Add(db.AddParameter(cmd, "@image_set", DbType.Int32, image_set_id));
                cmd.Parameters.Add(db.AddParameter(cmd, "@page", DbType.Int32, (int)update_mode.page));
                cmd.Parameters.Add(db.AddParameter(cmd, "@show_image", DbType.Int32, update_mode.show));
                cmd.Parameters.Add(db.AddParameter(cmd, "@template_name", DbType.String, 125, template_name));
                cmd.Parameters.Add(db.AddParameter(cmd, "@update_tag", DbType.String, UpdateTagSize, update_tag));
                
                cmd.ExecuteNonQuery();

                ret = true;
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError("UpdateProductPageImageSet(): -> " + ex.Message);
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return ret;
        }


        /*
         *  Other information retrieval functions
        */

        public BounceUpdateRequest  GetLastEpopRfStatsCommunicatorEnd(string epop_serial_number, ref EPOP_RfStatsCommunicatorEnd stats)
        {
            // Reads every row of EPOP_communicator_rfStats_vw for the serial and keeps only the
            // last one read in stats. The query has no ORDER BY, so which row that is depends on
            // the view. With no rows stats is left as the caller passed it and the result is still
            // OkGeneral.
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "SELECT time_stamp, antennaSerialNumber, displaySerialNumber, result, product_update_id, bounce_manager_queue_id, audit_id, RetryCount, LQI, RSSI, sessionsOutstanding, packetErrors, averageWindowSize, retransReRequest, retransTimeout, wakeupFailures, sessionTime, invalidPacketCount, packetSuccess, lbtBackoff, sessionFail " +
                   "FROM EPOP_communicator_rfStats_vw " +
                   "WHERE displaySerialNumber = @p_serial_number";

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_serial_number", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    EPOP_RfStatsCommunicatorEnd es;
                    // time_stamp is turned into a string and parsed back, so the conversion uses
                    // the current culture's date format.
                    es.time_stamp = Convert.ToDateTime(dr["time_stamp"].ToString());
                    es.antennaSerialNumber = dr["antennaSerialNumber"].ToString();
                    es.displaySerialNumber = dr["displaySerialNumber"].ToString();
                    es.queue_id = (int)dr["bounce_manager_queue_id"];
                    es.audit_id = (int)dr["audit_id"];
                    // Columns from the linked update may be null and default to 0; the counter
                    // columns below are unboxed directly and must be non-null bigint.
                    es.product_update_handle = dr["product_update_id"] == DBNull.Value ? 0 : (int)dr["product_update_id"];
                    es.update_retry_count = dr["RetryCount"] == DBNull.Value ? 0 : (int)dr["RetryCount"];
                    es.update_result = dr["result"] == DBNull.Value ? 0 : (int)dr["result"];
                    es.LQI = (Int64)dr["LQI"];
                    es.RSSI = (Int64)dr["RSSI"];
                    es.sessionsOutstanding = (Int64)dr["sessionsOutstanding"];
                    es.packetErrors = (Int64)dr["packetErrors"];
                    es.averageWindowSize = (Int64)dr["averageWindowSize"];
                    es.retransReRequest = (Int64)dr["retransReRequest"];
                    es.retransTimeout = (Int64)dr["retransTimeout"];
                    es.wakeupFailures = (Int64)dr["wakeupFailures"];
                    es.sessionTime = (Int64)dr["sessionTime"];
                    es.invalidPacketCount = (Int64)dr["invalidPacketCount"];
                    es.packetSuccess = (Int64)dr["packetSuccess"];
                    es.lbtBackoff = (Int64)dr["lbtBackoff"];
                    es.sessionFail = (int)dr["sessionFail"];

                    stats = es;
                }
                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetLastEpopRfStatsCommunicatorEnd(): _last_sql_error = " + _last_sql_error);
                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Appends every communicator-side statistics row for the serial, newest first, joining the
        /// image update audit to add the update id, retries and result. Rows added before an error
        /// stay in the list.
        /// </summary>
        public BounceUpdateRequest GetEpopRfStatsCommunicatorEnd(string epop_serial_number, ref List<EPOP_RfStatsCommunicatorEnd> stats_list)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "SELECT A.time_stamp, A.antennaSerialNumber, A.displaySerialNumber, B.product_update_id, B.retries, B.result, A.bounce_manager_queue_id, A.audit_id, A.LQI, A.RSSI, A.sessionsOutstanding, packetErrors, averageWindowSize, retransReRequest, retransTimeout, wakeupFailures, sessionTime, invalidPacketCount, packetSuccess, lbtBackoff, sessionFail FROM audit_antenna_get_epop_stats_tbl A LEFT JOIN audit_display_image_update_tbl B ON B.bounce_manager_queue_id = A.bounce_manager_queue_id WHERE A.displaySerialNumber = @p_serial_number ORDER BY time_stamp DESC";

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_serial_number", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    EPOP_RfStatsCommunicatorEnd es;
                    es.time_stamp = Convert.ToDateTime(dr["time_stamp"].ToString());
                    es.antennaSerialNumber = dr["antennaSerialNumber"].ToString();
                    es.displaySerialNumber = dr["displaySerialNumber"].ToString();
                    es.queue_id = (int)dr["bounce_manager_queue_id"];
                    es.audit_id = (int)dr["audit_id"];
                    es.product_update_handle = dr["product_update_id"] == DBNull.Value ? 0 : (int)dr["product_update_id"];
                    es.update_retry_count = dr["retries"] == DBNull.Value ? 0 : (int)dr["retries"];
                    es.update_result = dr["result"] == DBNull.Value ? 0 : (int)dr["result"];
                    es.LQI = (Int64)dr["LQI"];
                    es.RSSI = (Int64)dr["RSSI"];
                    es.sessionsOutstanding = (Int64)dr["sessionsOutstanding"];
                    es.packetErrors = (Int64)dr["packetErrors"];
                    es.averageWindowSize = (Int64)dr["averageWindowSize"];
                    es.retransReRequest = (Int64)dr["retransReRequest"];
                    es.retransTimeout = (Int64)dr["retransTimeout"];
                    es.wakeupFailures = (Int64)dr["wakeupFailures"];
                    es.sessionTime = (Int64)dr["sessionTime"];
                    es.invalidPacketCount = (Int64)dr["invalidPacketCount"];
                    es.packetSuccess = (Int64)dr["packetSuccess"];
                    es.lbtBackoff = (Int64)dr["lbtBackoff"];
                    es.sessionFail = (int)dr["sessionFail"];

                    stats_list.Add(es);
                }
                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetEpopRfStatsCommunicatorEnd(): _last_sql_error = " + _last_sql_error);
                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Same as GetEpopRfStatsCommunicatorEnd but returns only rows with audit_id greater than
        /// the one given, so passing the highest audit_id already read fetches only newer rows.
        /// </summary>
        public BounceUpdateRequest GetEpopRfStatsCommunicatorEnd_FilterAuditID(string epop_serial_number, int audit_id, ref List<EPOP_RfStatsCommunicatorEnd> stats_list)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "SELECT A.time_stamp, A.antennaSerialNumber, A.displaySerialNumber, B.product_update_id, B.retries, B.result, A.bounce_manager_queue_id, A.audit_id, A.LQI, A.RSSI, A.sessionsOutstanding, packetErrors, averageWindowSize, retransReRequest, retransTimeout, wakeupFailures, sessionTime, invalidPacketCount, packetSuccess, lbtBackoff, sessionFail FROM audit_antenna_get_epop_stats_tbl A LEFT JOIN audit_display_image_update_tbl B ON B.bounce_manager_queue_id = A.bounce_manager_queue_id WHERE audit_id > @p_audit_id  AND A.displaySerialNumber = @p_serial_number ORDER BY time_stamp DESC";

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_serial_number", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_audit_id", DbType.Int32, audit_id));
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    EPOP_RfStatsCommunicatorEnd es;
                    es.time_stamp = Convert.ToDateTime(dr["time_stamp"].ToString());
                    es.antennaSerialNumber = dr["antennaSerialNumber"].ToString();
                    es.displaySerialNumber = dr["displaySerialNumber"].ToString();
                    es.queue_id = (int)dr["bounce_manager_queue_id"];
                    es.audit_id = (int)dr["audit_id"];
                    es.product_update_handle = dr["product_update_id"] == DBNull.Value ? 0 : (int)dr["product_update_id"];
                    es.update_retry_count = dr["retries"] == DBNull.Value ? 0 : (int)dr["retries"];
                    es.update_result = dr["result"] == DBNull.Value ? 0 : (int)dr["result"];
                    es.LQI = (Int64)dr["LQI"];
                    es.RSSI = (Int64)dr["RSSI"];
                    es.sessionsOutstanding = (Int64)dr["sessionsOutstanding"];
                    es.packetErrors = (Int64)dr["packetErrors"];
                    es.averageWindowSize = (Int64)dr["averageWindowSize"];
                    es.retransReRequest = (Int64)dr["retransReRequest"];
                    es.retransTimeout = (Int64)dr["retransTimeout"];
                    es.wakeupFailures = (Int64)dr["wakeupFailures"];
                    es.sessionTime = (Int64)dr["sessionTime"];
                    es.invalidPacketCount = (Int64)dr["invalidPacketCount"];
                    es.packetSuccess = (Int64)dr["packetSuccess"];
                    es.lbtBackoff = (Int64)dr["lbtBackoff"];
                    es.sessionFail = (int)dr["sessionFail"];

                    stats_list.Add(es);
                }
                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetEpopRfStatsCommunicatorEnd_FilterAuditID(): _last_sql_error = " + _last_sql_error);
                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Returns communicator-side rows whose linked image update has the given id; rows without
        /// an update link are excluded because the WHERE needs a matching product_update_id.
        /// </summary>
        public BounceUpdateRequest GetEpopRfStatsCommunicatorEnd_FilterUpdateHandle(int update_handle, ref List<EPOP_RfStatsCommunicatorEnd> stats_list)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "SELECT A.time_stamp, A.antennaSerialNumber, A.displaySerialNumber, B.product_update_id, B.retries, B.result, A.bounce_manager_queue_id, A.audit_id, A.LQI, A.RSSI, A.sessionsOutstanding, packetErrors, averageWindowSize, retransReRequest, retransTimeout, wakeupFailures, sessionTime, invalidPacketCount, packetSuccess, lbtBackoff, sessionFail FROM audit_antenna_get_epop_stats_tbl A LEFT JOIN audit_display_image_update_tbl B ON B.bounce_manager_queue_id = A.bounce_manager_queue_id WHERE product_update_id = @p_update_handle ORDER BY time_stamp DESC";

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_update_handle", DbType.Int32, update_handle));
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    EPOP_RfStatsCommunicatorEnd es;
                    es.time_stamp = Convert.ToDateTime(dr["time_stamp"].ToString());
                    es.antennaSerialNumber = dr["antennaSerialNumber"].ToString();
                    es.displaySerialNumber = dr["displaySerialNumber"].ToString();
                    es.queue_id = (int)dr["bounce_manager_queue_id"];
                    es.audit_id = (int)dr["audit_id"];
                    es.product_update_handle = dr["product_update_id"] == DBNull.Value ? 0 : (int)dr["product_update_id"];
                    es.update_retry_count = dr["retries"] == DBNull.Value ? 0 : (int)dr["retries"];
                    es.update_result = dr["result"] == DBNull.Value ? 0 : (int)dr["result"];
                    es.LQI = (Int64)dr["LQI"];
                    es.RSSI = (Int64)dr["RSSI"];
                    es.sessionsOutstanding = (Int64)dr["sessionsOutstanding"];
                    es.packetErrors = (Int64)dr["packetErrors"];
                    es.averageWindowSize = (Int64)dr["averageWindowSize"];
                    es.retransReRequest = (Int64)dr["retransReRequest"];
                    es.retransTimeout = (Int64)dr["retransTimeout"];
                    es.wakeupFailures = (Int64)dr["wakeupFailures"];
                    es.sessionTime = (Int64)dr["sessionTime"];
                    es.invalidPacketCount = (Int64)dr["invalidPacketCount"];
                    es.packetSuccess = (Int64)dr["packetSuccess"];
                    es.lbtBackoff = (Int64)dr["lbtBackoff"];
                    es.sessionFail = (int)dr["sessionFail"];

                    stats_list.Add(es);
                }
                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetEpopRfStatsCommunicatorEnd_FilterUpdateHandle(): _last_sql_error = " + _last_sql_error);
                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Appends EPOP-side statistics rows for the serial, newest first. Every column is unboxed
        /// as int, so a null in any of them stops the read with FailedDatabaseAccess, keeping the
        /// rows already added.
        /// </summary>
        public BounceUpdateRequest GetEpopRfStatsEpopEnd(string epop_serial_number, ref List<EPOP_RfStatsEpopEnd> stats_list)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "SELECT time_stamp, antennaSerialNumber, displaySerialNumber, result, bounce_manager_queue_id, audit_id, RSSI, packetErrors, transmissionFailures, missedSyncPackets, numberOfResyncs, numberOfUpdates, LQI FROM audit_epop_stats_tbl WHERE displaySerialNumber = @p_serial_number ORDER BY time_stamp DESC";

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_serial_number", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    EPOP_RfStatsEpopEnd es;
                    es.time_stamp = Convert.ToDateTime(dr["time_stamp"].ToString());
                    es.antennaSerialNumber = dr["antennaSerialNumber"].ToString();
                    es.displaySerialNumber = dr["displaySerialNumber"].ToString();
                    es.result = (int)dr["result"];                    
                    es.queue_id = (int)dr["bounce_manager_queue_id"];
                    es.audit_id = (int)dr["audit_id"];
                    
                    es.RSSI = (int)dr["RSSI"];
                    es.packetErrors = (int)dr["packetErrors"];
                    es.transmissionFailures = (int)dr["transmissionFailures"];
                    es.missedSyncPackets = (int)dr["missedSyncPackets"];
                    es.numberOfResyncs = (int)dr["numberOfResyncs"];
                    es.numberOfUpdates = (int)dr["numberOfUpdates"];
                    es.LQI = (int)dr["LQI"];
                    
                    stats_list.Add(es);
                }
                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetEpopRfStatsEpopEnd(): _last_sql_error = " + _last_sql_error);
                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Same as GetEpopRfStatsEpopEnd but limited to rows with audit_id greater than the one
        /// given.
        /// </summary>
        public BounceUpdateRequest GetEpopRfStatsEpopEnd_FilterAuditID(string epop_serial_number, int audit_id, ref List<EPOP_RfStatsEpopEnd> stats_list)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "SELECT time_stamp, antennaSerialNumber, displaySerialNumber, result, bounce_manager_queue_id, audit_id, RSSI, packetErrors, transmissionFailures, missedSyncPackets, numberOfResyncs, numberOfUpdates, LQI FROM audit_epop_stats_tbl WHERE audit_id > @p_audit_id AND displaySerialNumber = @p_serial_number ORDER BY time_stamp DESC";

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_serial_number", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_audit_id", DbType.Int32, audit_id));
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    EPOP_RfStatsEpopEnd es;
                    es.time_stamp = Convert.ToDateTime(dr["time_stamp"].ToString());
                    es.antennaSerialNumber = dr["antennaSerialNumber"].ToString();
                    es.displaySerialNumber = dr["displaySerialNumber"].ToString();
                    es.result = (int)dr["result"];                    
                    es.queue_id = (int)dr["bounce_manager_queue_id"];
                    es.audit_id = (int)dr["audit_id"];
                    
                    es.RSSI = (int)dr["RSSI"];
                    es.packetErrors = (int)dr["packetErrors"];
                    es.transmissionFailures = (int)dr["transmissionFailures"];
                    es.missedSyncPackets = (int)dr["missedSyncPackets"];
                    es.numberOfResyncs = (int)dr["numberOfResyncs"];
                    es.numberOfUpdates = (int)dr["numberOfUpdates"];
                    es.LQI = (int)dr["LQI"];
                    
                    stats_list.Add(es);
                }
                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetEpopRfStatsEpopEnd_FilterAuditID(): _last_sql_error = " + _last_sql_error);
                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Filtering on B in the WHERE turns the LEFT JOIN into a match-only join, so only
        /// statistics rows linked to that update are returned.
        /// </summary>
        public BounceUpdateRequest GetEpopRfStatsEpopEnd_FilterUpdateHandle(int update_handle, ref List<EPOP_RfStatsEpopEnd> stats_list)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "SELECT A.time_stamp, A.antennaSerialNumber, A.displaySerialNumber, A.result, A.bounce_manager_queue_id, A.audit_id, A.RSSI, A.packetErrors, A.transmissionFailures, A.missedSyncPackets, A.numberOfResyncs, A.numberOfUpdates, A.LQI FROM audit_epop_stats_tbl A LEFT JOIN audit_display_image_update_tbl B ON B.bounce_manager_queue_id = A.bounce_manager_queue_id WHERE B.product_update_id = @p_product_update_id ORDER BY time_stamp DESC";

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_product_update_id", DbType.Int32, update_handle));
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    EPOP_RfStatsEpopEnd es;
                    es.time_stamp = Convert.ToDateTime(dr["time_stamp"].ToString());
                    es.antennaSerialNumber = dr["antennaSerialNumber"].ToString();
                    es.displaySerialNumber = dr["displaySerialNumber"].ToString();
                    es.result = (int)dr["result"];                    
                    es.queue_id = (int)dr["bounce_manager_queue_id"];
                    es.audit_id = (int)dr["audit_id"];
                    
                    es.RSSI = (int)dr["RSSI"];
                    es.packetErrors = (int)dr["packetErrors"];
                    es.transmissionFailures = (int)dr["transmissionFailures"];
                    es.missedSyncPackets = (int)dr["missedSyncPackets"];
                    es.numberOfResyncs = (int)dr["numberOfResyncs"];
                    es.numberOfUpdates = (int)dr["numberOfUpdates"];
                    es.LQI = (int)dr["LQI"];
                    
                    stats_list.Add(es);
                }
                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetEpopRfStatsEpopEnd_FilterUpdateHandle(): _last_sql_error = " + _last_sql_error);
                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Appends per-communicator statistics rows, newest first. The serial parameter uses
        /// SystemInterface.AntennaSerialNumberSize, not the display serial size used elsewhere.
        /// </summary>
        public BounceUpdateRequest GetCommunicatorRfStats(string communicator_serial_number, ref List<Communicator_RfStats> stats_list)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "SELECT time_stamp, antennaSerialNumber, RSSI, averageWindowSize, retransReRequest, retransTimeout, wakeupFailures, lbtBackoff, invalidPacketCount, audit_id FROM audit_antenna_get_ec_stats_tbl WHERE antennaSerialNumber = @p_serial_number ORDER BY time_stamp DESC";

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_serial_number", DbType.String, SystemInterface.AntennaSerialNumberSize, communicator_serial_number));
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    Communicator_RfStats es = default(Communicator_RfStats);
                    es.time_stamp = Convert.ToDateTime(dr["time_stamp"].ToString());
                    es.antennaSerialNumber = dr["antennaSerialNumber"].ToString();
                    es.RSSI = (Int64)dr["RSSI"];
                    es.averageWindowSize = (Int64)dr["averageWindowSize"];
                    es.retransReRequest = (Int64)dr["retransReRequest"];
                    es.retransTimeout = (Int64)dr["retransTimeout"];
                    es.wakeupFailures = (Int64)dr["wakeupFailures"];
                    es.lbtBackoff = (Int64)dr["lbtBackoff"];
                    es.invalidPacketCount = (Int64)dr["invalidPacketCount"];
                    es.audit_id = (int)dr["audit_id"];

                    stats_list.Add(es);
                }
                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetCommunicatorRfStats(): _last_sql_error = " + _last_sql_error);
                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Same as GetCommunicatorRfStats but limited to rows with audit_id greater than the one
        /// given.
        /// </summary>
        public BounceUpdateRequest GetCommunicatorRfStats_FilterAuditID(string communicator_serial_number, int audit_id, ref List<Communicator_RfStats> stats_list)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            DbDataReader dr = null;
            Database db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandText = "SELECT time_stamp, antennaSerialNumber, RSSI, averageWindowSize, retransReRequest, retransTimeout, wakeupFailures, lbtBackoff, invalidPacketCount, audit_id FROM audit_antenna_get_ec_stats_tbl WHERE audit_id > @p_audit_id AND antennaSerialNumber = @p_serial_number ORDER BY time_stamp DESC";

                cmd.Parameters.Add(db.AddParameter(cmd, "@p_serial_number", DbType.String, SystemInterface.AntennaSerialNumberSize, communicator_serial_number));
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_audit_id", DbType.Int32, audit_id));
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    Communicator_RfStats es = default(Communicator_RfStats);
                    es.time_stamp = Convert.ToDateTime(dr["time_stamp"].ToString());
                    es.antennaSerialNumber = dr["antennaSerialNumber"].ToString();
                    es.RSSI = (Int64)dr["RSSI"];
                    es.averageWindowSize = (Int64)dr["averageWindowSize"];
                    es.retransReRequest = (Int64)dr["retransReRequest"];
                    es.retransTimeout = (Int64)dr["retransTimeout"];
                    es.wakeupFailures = (Int64)dr["wakeupFailures"];
                    es.lbtBackoff = (Int64)dr["lbtBackoff"];
                    es.invalidPacketCount = (Int64)dr["invalidPacketCount"];
                    es.audit_id = (int)dr["audit_id"];

                    stats_list.Add(es);
                }
                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("GetCommunicatorRfStats_FilterAuditID(): _last_sql_error = " + _last_sql_error);
                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }

        /// <summary>
        /// Runs BounceAPI_CancelBatch for the tag and returns OkGeneral whenever the call
        /// completes, without checking how many updates, if any, were cancelled; errors give
        /// FailedDatabaseAccess.
        /// </summary>
        public BounceUpdateRequest CancelBatch(string update_tag)
        {
            BounceUpdateRequest result = BounceUpdateRequest.Undefined;

            DbCommand cmd = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandText = "BounceAPI_CancelBatch";

                cmd.Parameters.Add(db.AddParameter(cmd, "@update_tag", DbType.String, UpdateTagSize, update_tag));

                cmd.ExecuteNonQuery();

                result = BounceUpdateRequest.OkGeneral;
            }
            catch (Exception ex)
            {
                _last_sql_error = ex.Message;
                Logger.Instance.appendError("CancelBatch(): _last_sql_error = " + _last_sql_error);

                result = BounceUpdateRequest.FailedDatabaseAccess;
            }
            finally
            {
                if (db != null)
                {
                    db.Close();
                }
            }

            return result;
        }
    }
}
