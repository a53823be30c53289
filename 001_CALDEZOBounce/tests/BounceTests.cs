/*
 * Drives the API's product, update and system interfaces against a database built from a SQL
 * script, and checks both the return codes and the rows each call leaves behind. One fixture
 * object is shared by every test in the class: it locates the solution root, starts the SQL
 * server, loads the script and constructs a single API instance. The tests then play the server
 * side by reading and writing tables directly through the fixture's Scalar helper. A counter on
 * the fixture hands out fresh serials, product ids and bitmap seeds, so tests sharing one database
 * do not collide. A few tests change static fields through reflection or change system_tbl
 * settings, and some of them restore those values before they finish.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Runtime.InteropServices;
using SqlStub;
using Xunit;
using static CALDEZO.Bounce.ProductInterface;
using static CALDEZO.Bounce.SystemInterface;
using static CALDEZO.Bounce.UpdateInterface;

namespace CALDEZO.Bounce.Tests
{
    /// <summary>
    /// One Bounce database on the SQL Server stand-in and one Bounce API instance, built as a caller builds it.
    /// The tests play the Bounce server's part (configured EPOPs, audit rows) with plain SQL.
    /// </summary>
    public class BounceFixture : IDisposable
    {
        /// <summary>
        /// Started once for the fixture and ended by Dispose, so its database lives for every test
        /// in the class.
        /// </summary>
        public readonly SqlStubServer Server;
        /// <summary>
        /// The API and Scalar both use this one connection string, so rows the tests write by hand
        /// are visible to the API and rows the API writes can be checked by hand.
        /// </summary>
        public readonly string ConnectionString;
        /// <summary>
        /// Every test uses this single instance. State on it and in its database carries over from
        /// test to test, which is why each test makes its own products and EPOPs from fresh ids.
        /// </summary>
        public readonly Bounce Api;
        /// <summary>
        /// Backing value for Next. It starts at 0, so the first Next returns 1.
        /// </summary>
        int next;

        public BounceFixture()
        {
            // The search walks up from the test binaries' folder to the folder holding
            // Signage.slnx. The script path below is built relative to that folder.
            string root = AppDomain.CurrentDomain.BaseDirectory;
            // TrimEnd removes a trailing separator first, because GetDirectoryName of "a/b/"
            // returns "a/b" (the same folder) rather than "a".
            while (!File.Exists(Path.Combine(root, "Signage.slnx")))
                root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar));
            // The server has to be running before the script can be run against it and before a
            // connection string can be asked for.
            Server = SqlStubServer.Start();
            // Loads bounce.sql under the name "Bounce", the same name used for the connection
            // string on the next line.
            Server.RunScript(Path.Combine(root, "stubs", "BounceDatabase", "bounce.sql"), "Bounce");
            ConnectionString = Server.ConnectionString("Bounce");
            // Constructing the API registers "Bounce tests" in application_tbl and writes the
            // construction line to the API log. Connect and LoggingDirectory rely on both.
            Api = new Bounce("Bounce tests", ConnectionString, 0);
        }

        /// <summary>
        /// Disposing the server ends the database once the whole class has run, so nothing written
        /// by the tests outlives the run.
        /// </summary>
        public void Dispose() { Server.Dispose(); }

        /// <summary>
        /// Pre-increment, so successive calls return 1, 2, 3 and so on. Callers use the value only
        /// to keep ids and seeds distinct.
        /// </summary>
        public int Next() { return ++next; }

        /// <summary>
        /// Runs one SQL batch on its own connection and returns the first column of the first row.
        /// ExecuteScalar gives null when the batch returns no rows, as plain UPDATE, INSERT or
        /// DELETE batches do.
        /// </summary>
        public object Scalar(string sql, params object[] args)
        {
            // A new connection on each call, disposed when the using block ends, so no transaction
            // or session state links one call to the next.
            using (SqlConnection c = new SqlConnection(ConnectionString))
            using (SqlCommand cmd = new SqlCommand(sql, c))
            {
                // Arguments bind by position: Sql("... @p0 ... @p1", handle, s) binds handle to
                // @p0 and s to @p1.
                for (int i = 0; i < args.Length; i++)
                    cmd.Parameters.AddWithValue("@p" + i, args[i] ?? DBNull.Value);
                c.Open();
                // A column holding NULL comes back as DBNull.Value, not null.
                // SystemImagesAndTemplates compares against DBNull.Value for this reason.
                return cmd.ExecuteScalar();
            }
        }
    }

    /// <summary>
    /// Every test makes its own ids through the fixture counter. Checks on tables that every test
    /// shares, such as alert_tbl or the work queue, use deltas, "at least" bounds or filters on
    /// this test's own ids.
    /// </summary>
    public class BounceTests : IClassFixture<BounceFixture>
    {
        readonly BounceFixture fx;
        readonly Bounce api;
        /// <summary>
        /// These three properties read through api on each access instead of caching the
        /// interfaces.
        /// </summary>
        ProductInterface products { get { return api.productInterface; } }
        UpdateInterface updates { get { return api.updateInterface; } }
        SystemInterface system { get { return api.systemInterface; } }

        public BounceTests(BounceFixture fixture) { fx = fixture; api = fixture.Api; }

        /// <summary>
        /// Example: when Next returns 7 the serial is "AB00000007B". SerialNumberPatterns shows
        /// that this two letters, eight digits, trailing B form is accepted and stored with
        /// rfVersion 3.
        /// </summary>
        string Serial() { return string.Format("AB{0:D8}B", fx.Next()); }
        /// <summary>
        /// Example: "P12" when Next returns 12.
        /// </summary>
        string Product() { return "P" + fx.Next(); }
        object Sql(string sql, params object[] args) { return fx.Scalar(sql, args); }

        /// <summary>A bitmap of the given size and format whose pixels differ from every other one made here.</summary>
        Bitmap Bmp(int w, int h, PixelFormat format = PixelFormat.Format1bppIndexed)
        {
            // The default 1bpp indexed format is the one the update calls accept.
            // ImageSizeAndFormatRules shows 24bpp RGB is refused.
            Bitmap b = new Bitmap(w, h, format);
            // Locks the whole image so the random bytes cover every row.
            BitmapData d = b.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, format);
            // The stride is the row length in bytes, padded to a multiple of 4. For a 400 pixel
            // wide 1bpp image it is 52 (400 / 8 = 50, rounded up), so a 400x160 bitmap takes 8320
            // bytes. Math.Abs covers bottom-up bitmaps, whose stride is negative.
            byte[] bits = new byte[Math.Abs(d.Stride) * h];
            // Seeding from the counter gives each bitmap different pixels. The duplicate-image
            // check in ImageSizeAndFormatRules depends on earlier images not matching the one it
            // repeats.
            new Random(fx.Next()).NextBytes(bits);
            // The copy has to happen between LockBits and UnlockBits. Scan0 is valid only while
            // the bits are locked.
            Marshal.Copy(bits, 0, d.Scan0, bits.Length);
            b.UnlockBits(d);
            return b;
        }

        /// <summary>A product with one EPOP assigned that the Bounce server has configured.</summary>
        string ConfiguredProduct(out string serial)
        {
            // Asserting every step means a setup failure stops the calling test here, rather than
            // showing up later as a misleading update result.
            string p = Product();
            serial = Serial();
            Assert.Equal(ProductRes.Success, products.AddProduct(p, "d", "x"));
            Assert.Equal(ProductRes.Success, products.AddEpop(serial));
            Assert.Equal(ProductRes.Success, products.AssignEpop(serial, p));
            // Sets two display_tbl columns directly in place of the server. DeviceInformation and
            // Images show that a row set this way reads back as FullyConfigured and as type
            // EPOP300.
            Sql("UPDATE display_tbl SET configured = 2, dtype = 1 WHERE serialNumber = @p0", serial);
            return p;
        }

        /// <summary>
        /// Queues a distinct 400x160 image for product p at medium priority under the given tag and
        /// returns the handle. Callers use the tag later to cancel or query the batch.
        /// </summary>
        int Queued(string p, string tag)
        {
            // Starts at -1 so that a handle the call failed to set cannot be mistaken for a real,
            // positive one.
            int handle = -1;
            Assert.Equal(BounceUpdateRequest.OkUpdateQueued, updates.UpdateProductImage(Bmp(400, 160), p, BounceUpdatePriority.MediumPriority, tag, true, ref handle));
            return handle;
        }

        [Fact]
        public void Connect()
        {
            // Checks that the connection string handed to the API reaches the database.
            Assert.True(api.DbConnectionOK());
            // The value comes back as an int, so the cast holds. The row exists only because
            // constructing the fixture's API registered that application name.
            Assert.True((int)Sql("SELECT application_id FROM application_tbl WHERE name = 'Bounce tests'") > 1);
        }

        [Fact]
        public void Products()
        {
            string p = Product();
            List<ProductDetails> list = new List<ProductDetails>();
            Assert.Equal(ProductRes.Success, products.AddProduct(p, "desc", "details"));
            // Adding an existing product does not fail. It returns its own success code and
            // overwrites the description and details, which the next line and GetAllProducts both
            // confirm.
            Assert.Equal(ProductRes.SuccessProductAlreadyExists, products.AddProduct(p, "desc2", "details2"));
            Assert.Equal("desc2", Sql("SELECT description FROM product_tbl WHERE externalIdentifier = @p0", p));
            Assert.True(products.ProductExists(p));
            // The list is passed by ref and filled by the call. The meaning of the false flag is
            // not exercised here.
            Assert.Equal(ProductRes.Success, products.GetAllProducts(ref list, false));
            Assert.Contains(list, d => d.external_product_id == p && d.details == "details2");
            Assert.Equal(ProductRes.Success, products.DeleteProduct(p));
            Assert.False(products.ProductExists(p));
            // A second delete of the same id reports the product as missing instead of succeeding
            // again.
            Assert.Equal(ProductRes.FailedProductDoesNotExist, products.DeleteProduct(p));
        }

        [Fact]
        public void Epops()
        {
            string s = Serial();
            Assert.Equal(ProductRes.Success, products.AddEpop(s));
            Assert.True(products.EpopExists(s));
            // Unlike AddProduct, adding an EPOP that already exists is an error.
            Assert.Equal(ProductRes.FailedEpopAlreadyExists, products.AddEpop(s));
            Assert.Equal(ProductRes.Success, products.DeleteEpop(s));
            Assert.False(products.EpopExists(s));
            // Deleting twice gives the missing-EPOP code, mirroring DeleteProduct.
            Assert.Equal(ProductRes.FailedEpopDoesNotExist, products.DeleteEpop(s));
        }

        [Fact]
        public void AssignAndUnassign()
        {
            // owner starts as null so the check on the next lines shows that GetEpopsProduct
            // filled it in.
            string p = Product(), s1 = Serial(), s2 = Serial(), owner = null;
            List<string> assigned = new List<string>(), unassigned = new List<string>();
            // Setup results are not asserted here. Products and Epops already cover those calls.
            products.AddProduct(p, "", "");
            products.AddEpop(s1);
            products.AddEpop(s2);
            Assert.Equal(ProductRes.Success, products.AssignEpop(s1, p));
            Assert.Equal(ProductRes.Success, products.GetAllEpopsAssignedToProduct(p, ref assigned));
            // Only s1 is assigned, so the assigned list holds exactly that serial. The second EPOP
            // shows up only in the unassigned list.
            Assert.Equal(new[] { s1 }, assigned);
            Assert.Equal(ProductRes.Success, products.GetAllUnassignedEpops(ref unassigned));
            Assert.Contains(s2, unassigned);
            Assert.DoesNotContain(s1, unassigned);
            Assert.Equal(ProductRes.Success, products.GetEpopsProduct(s1, ref owner));
            Assert.Equal(p, owner);
            // Product() mints an id that was never added, so the assignment fails on the product,
            // not on the EPOP.
            Assert.Equal(ProductRes.FailedProductNotValid, products.AssignEpop(s2, Product()));
            Assert.Equal(ProductRes.Success, products.UnassignEpop(s1));
            // Cleared so the Assert.Empty below sees only what the second call returns.
            assigned.Clear();
            products.GetAllEpopsAssignedToProduct(p, ref assigned);
            Assert.Empty(assigned);
        }

        [Fact]
        public void UpdateProductImageAndStatus()
        {
            string s;
            string p = ConfiguredProduct(out s);
            int handle = -1;
            // The long overload takes image, product, priority, tag, a flag and the handle. A
            // successful queue sets the handle to a positive id.
            Assert.Equal(BounceUpdateRequest.OkUpdateQueued, updates.UpdateProductImage(Bmp(400, 160), p, BounceUpdatePriority.MediumPriority, "upd", true, ref handle));
            Assert.True(handle > 0);
            Assert.Equal(BounceUpdaterStatus.UpdateQueued, updates.GetProductUpdateStatus(handle));
            // An id 1000 past a fresh handle is assumed not to exist yet, so the status call
            // reports the handle as invalid instead of throwing.
            Assert.Equal(BounceUpdaterStatus.InvalidUpdateHandle, updates.GetProductUpdateStatus(handle + 1000));
            Bitmap shown = null;
            // Right after queuing, before any server processing, GetEpopImage already returns the
            // new 400x160 image. Compare GetDisplayedEpopImage in Images, which needs
            // display_tbl.image_id set first.
            Assert.Equal(ProductRes.Success, products.GetEpopImage(s, ref shown));
            Assert.Equal(new Size(400, 160), shown.Size);
            // Without a configured EPOP the update is refused (update_config 0: no automatic assignment).
            string bare = Product();
            products.AddProduct(bare, "", "");
            // The short overload takes only image, product, tag and handle. A product with no
            // EPOPs is refused before any queuing.
            Assert.Equal(BounceUpdateRequest.FailedProductHasNoEpops, updates.UpdateProductImage(Bmp(400, 160), bare, "t", ref handle));
            // A product id that was never added gives a different code from a product with no
            // EPOPs.
            Assert.Equal(BounceUpdateRequest.FailedProductNotInDatabase, updates.UpdateProductImage(Bmp(400, 160), Product(), "t", ref handle));
        }

        [Fact]
        public void DatabaseStatisticsAfterImageUpdates()
        {
            // The statistics run after every 10000th image update; -1 makes the next one run them.
            string s;
            string p = ConfiguredProduct(out s);
            // NumberOfDatabaseAccesses is a private static on Database, reached by reflection. The
            // value is not set back, so the counter continues from wherever this update leaves it.
            typeof(Database).GetField("NumberOfDatabaseAccesses", BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, -1);
            Queued(p, "stats");
            // Exactly one such alert is expected, so only this test's update is assumed to have
            // run the statistics.
            Assert.Equal(1, Sql("SELECT COUNT(*) FROM alert_tbl WHERE alert_type = 5 AND localisation_key = 'SYS_ALERT_DATABASE_SIZE'"));
        }

        [Fact]
        public void DownloadOnly()
        {
            string s;
            string p = ConfiguredProduct(out s);
            int handle = -1;
            // A download on page Two at low priority with the flag false. The three queries below
            // check that the image is stored for page Two but not shown.
            Assert.Equal(BounceUpdateRequest.OkUpdateQueued, updates.DownloadProductImage(Bmp(400, 160), p, Page.Two, BounceUpdatePriority.LowPriority, "dl", false, ref handle));
            // The queued job records show_update as 0, so the EPOPs are not told to switch to the
            // downloaded page.
            Assert.Equal(0, Sql("SELECT show_update FROM api_product_update_tbl WHERE api_product_update_id = @p0", handle));
            // The product's displayed page stays 0 because the image was only downloaded.
            Assert.Equal(0, Sql("SELECT page_displayed_image_set FROM product_tbl WHERE externalIdentifier = @p0", p));
            // The page Two image reference is now set, since the download stored an image for that
            // page.
            Assert.NotEqual(0, Sql("SELECT page2_image_set FROM product_tbl WHERE externalIdentifier = @p0", p));
        }

        [Fact]
        public void DisplayBroadcastInvalidateCancel()
        {
            string s;
            string p = ConfiguredProduct(out s);
            int handle = Queued(p, "batch1"), shown = -1;
            // Page Two never received an image for this product, so a request to display it is
            // refused with this code.
            Assert.Equal(BounceUpdateRequest.FailedPageHasBeenInvalidated, updates.DisplayProductImage(p, Page.Two, BounceUpdatePriority.HighPriority, "show", ref shown));
            Assert.Equal(BounceUpdateRequest.OkUpdateQueued, updates.DisplayProductImage(p, Page.One, BounceUpdatePriority.HighPriority, "show", ref shown));
            // Pins the action code stored on the queued display job's own row, found through the
            // handle the call returned.
            Assert.Equal(19, Sql("SELECT cAction FROM api_product_update_tbl WHERE api_product_update_id = @p0", shown));
            // A broadcast is not tied to one product. It is checked through api_group_update_tbl
            // by its tag, not through a handle.
            Assert.Equal(BounceUpdateRequest.OkUpdateQueued, updates.DisplayProductImageBroadcast(Page.One, BounceUpdatePriority.LowPriority, "all"));
            Assert.Equal(1, Sql("SELECT COUNT(*) FROM api_group_update_tbl WHERE update_tag = 'all' AND group_type_id = 2"));
            // The overload with a tag queues the invalidation as a product update row, which the
            // next line finds through the tag "inv".
            Assert.Equal(ProductRes.Success, products.InvalidateProductPage(p, Page.One, "inv"));
            // The query has no product filter, so it assumes no other test uses the tag "inv".
            Assert.Equal(23, Sql("SELECT cAction FROM api_product_update_tbl WHERE update_tag = 'inv'"));
            Assert.Equal(BounceUpdateRequest.OkGeneral, updates.CancelBatch("batch1"));
            Assert.Equal(BounceUpdaterStatus.UpdateCancelled, updates.GetProductUpdateStatus(handle));
        }

        [Fact]
        public void CompletedUpdates()
        {
            string s;
            string p = ConfiguredProduct(out s);
            // The tag "done" is what the batch queries below look up.
            int handle = Queued(p, "done");
            // The Bounce server finishes the job: status row, the EPOP's last update, its communicator.
            Sql("INSERT INTO status_product_update_tbl (api_product_update_id, application_id, product_id, status, update_page, show_update, cAction, update_tag) " +
                "SELECT api_product_update_id, application_id, product_id, 2, update_page, show_update, cAction, update_tag FROM api_product_update_tbl WHERE api_product_update_id = @p0; " +
                "DELETE FROM api_queue_tbl WHERE api_product_update_id = @p0", handle);
            // Fills in the EPOP's last-update columns the way the server would. lastUpdate 1 maps
            // to UpdateSuccessful and battery level 2.9 to Good in the EpopInfo checked below.
            Sql("UPDATE display_tbl SET lastProductUpdateId = @p0, lastUpdate = 1, lastRetryCount = 0, lastRSSI = -60, lastTemperature = 21.5, lastBatteryLevel = 2.9, lastUpdateTime = GETDATE() WHERE serialNumber = @p1", handle, s);
            List<CurrentUpdateStatus> done = new List<CurrentUpdateStatus>();
            List<EpopInfo> info = new List<EpopInfo>(), last = new List<EpopInfo>();
            List<ProductBatchInfo> pb = new List<ProductBatchInfo>();
            List<EPOPBatchInfo> eb = new List<EPOPBatchInfo>();
            // Success is reported once a status row with status 2 exists and the queue row is
            // gone, without any further call to the API.
            Assert.Equal(BounceUpdaterStatus.UpdateSuccessful, updates.GetProductUpdateStatus(handle));
            // Fills done with completed updates. The check below finds this test's handle among
            // them, together with its job type.
            updates.GetCompletedProductUpdates(ref done);
            Assert.Contains(done, d => d.update_handle == handle && d.update_status == BounceUpdaterStatus.UpdateSuccessful && d.job_type == JobType.UpdateProductImage);
            updates.GetCompletedUpdateInfo(handle, ref info);
            Assert.Equal(s, Assert.Single(info).epop_id);
            Assert.Equal(CompletedUpdateResult.UpdateSuccessful, info[0].update_result);
            Assert.Equal(EpopBatteryHealth.Good, info[0].battery_health);
            updates.GetLastCompletedUpdateInfo(p, ref last);
            Assert.Equal("done", Assert.Single(last).update_tag);
            Assert.True(updates.GetProductBatchStatus("done", ref pb));
            Assert.Equal(JobStatus.Completed, Assert.Single(pb).status);
            Assert.Equal(ProductJobResult.Success, pb[0].result);
            Assert.True(updates.GetEPOPBatchStatus("done", ref eb));
            Assert.Equal(CompletedUpdateResult.UpdateSuccessful, Assert.Single(eb).result);
            Assert.False(updates.UpdatesBeingProcessed(true));
        }

        [Fact]
        public void FailedUpdateReasons()
        {
            string s;
            string p = ConfiguredProduct(out s);
            // Tagged "lowbat" so GetEPOPBatchStatus below can find the failed EPOP through the
            // batch.
            int handle = Queued(p, "lowbat");
            // Same copy as in CompletedUpdates, but with status -1 and without deleting the queue
            // row. The failure is still reported.
            Sql("INSERT INTO status_product_update_tbl (api_product_update_id, application_id, product_id, status, update_page, show_update, cAction, update_tag) " +
                "SELECT api_product_update_id, application_id, product_id, -1, update_page, show_update, cAction, update_tag FROM api_product_update_tbl WHERE api_product_update_id = @p0", handle);
            // lastUpdate 0 with lastFailedReason 7 is what the API turns into
            // UpdateFailed_EpopLowBattery in both EpopInfo and EPOPBatchInfo.
            Sql("UPDATE display_tbl SET lastProductUpdateId = @p0, lastUpdate = 0, lastFailedReason = 7, lastRetryCount = 3, lastRSSI = -90 WHERE serialNumber = @p1", handle, s);
            List<EpopInfo> info = new List<EpopInfo>();
            List<EPOPBatchInfo> eb = new List<EPOPBatchInfo>();
            List<CurrentUpdateStatus> all = new List<CurrentUpdateStatus>();
            Assert.Equal(BounceUpdaterStatus.UpdateFailed, updates.GetProductUpdateStatus(handle));
            // The overload with a list returns the status of many updates. Single with a predicate
            // picks out this handle.
            updates.GetProductUpdateStatus(ref all);
            Assert.Equal(BounceUpdaterStatus.UpdateFailed, Assert.Single(all, u => u.update_handle == handle).update_status);
            updates.GetCompletedUpdateInfo(handle, ref info);
            Assert.Equal(CompletedUpdateResult.UpdateFailed_EpopLowBattery, Assert.Single(info).update_result);
            // The battery level column is not set in this test, yet the health comes back as
            // Replace.
            Assert.Equal(EpopBatteryHealth.Replace, info[0].battery_health);
            updates.GetEPOPBatchStatus("lowbat", ref eb);
            Assert.Equal(CompletedUpdateResult.UpdateFailed_EpopLowBattery, Assert.Single(eb).result);
        }

        [Fact]
        public void ForceRefreshAndDisplay()
        {
            string s, loose = Serial();
            string p = ConfiguredProduct(out s);
            products.AddEpop(loose);
            // With nothing queued yet, the EPOP has no image to resend.
            Assert.Equal(BounceUpdateRequest.FailedEpopHasNoValidImage, updates.ForceEPOPToRefreshImage(s));
            // An unassigned EPOP cannot show a product image. This is checked before any image
            // checks.
            Assert.Equal(BounceUpdateRequest.FailedEpopNotAssignedToAProduct, updates.ForceEPOPToDisplayCurrentProductImage(loose));
            // The EPOP is assigned, but its product has no image yet.
            Assert.Equal(BounceUpdateRequest.FailedProductHasNoValidImage, updates.ForceEPOPToDisplayCurrentProductImage(s));
            Queued(p, "f");
            // Gives the EPOP row an image id directly, as the server would after delivery, so both
            // force calls below have an image to work from.
            Sql("UPDATE display_tbl SET image_id = 23 WHERE serialNumber = @p0", s);
            Assert.Equal(BounceUpdateRequest.OkGeneral, updates.ForceEPOPToRefreshImage(s));
            Assert.Equal(BounceUpdateRequest.OkGeneral, updates.ForceEPOPToDisplayCurrentProductImage(s));
        }

        [Fact]
        public void PingAndCheckerBoard()
        {
            string s, loose = Serial();
            ConfiguredProduct(out s);
            products.AddEpop(loose);
            int ping = -1, board = -1;
            BouncePingStatus ps = BouncePingStatus.Unknown;
            BounceMarkEpopSwapOutStatus bs = BounceMarkEpopSwapOutStatus.Unknown;
            BouncePingResult pr = new BouncePingResult();
            // loose was added but is neither assigned nor marked configured, and a ping to it is
            // refused.
            Assert.Equal(BounceUpdateRequest.FailedInvalidEpop, updates.PingEpop(loose, BounceUpdatePriority.HighPriority, ref ping));
            Assert.Equal(BounceUpdateRequest.OkUpdateQueued, updates.PingEpop(s, BounceUpdatePriority.HighPriority, ref ping));
            Assert.Equal(BounceUpdateRequest.OkGeneral, updates.GetEpopPingStatus(ping, ref ps));
            Assert.Equal(BouncePingStatus.PingQueued, ps);
            // The checkerboard job gets its own handle, which is used the same way as the ping
            // handle.
            Assert.Equal(BounceUpdateRequest.OkUpdateQueued, updates.EpopDisplayCheckerBoard(s, BounceUpdatePriority.HighPriority, ref board));
            updates.GetEpopDisplayCheckerBoardStatus(board, ref bs);
            Assert.Equal(BounceMarkEpopSwapOutStatus.SwapOutImageQueued, bs);
            // The Bounce server answers both jobs.
            Sql("INSERT INTO audit_display_ping_tbl (bounce_manager_queue_id, update_tag, epopSerialNumber, antennaSerialNumber, result, numberOfUpdates, timer, temperature, battery_level) " +
                "SELECT bounce_manager_queue_id, update_tag, @p0, 'ZR00000001', 1, 4, 1.5, 20, 3.0 FROM bounce_manager_queue_tbl WHERE update_tag = @p1; " +
                "INSERT INTO audit_display_image_update_tbl (bounce_manager_queue_id, update_tag, result) SELECT bounce_manager_queue_id, update_tag, 0 FROM bounce_manager_queue_tbl WHERE update_tag = @p2; " +
                "DELETE FROM bounce_manager_queue_tbl WHERE update_tag IN (@p1, @p2)", s, ping.ToString(), board.ToString());
            updates.GetEpopPingStatus(ping, ref ps);
            Assert.Equal(BouncePingStatus.PingSuccessful, ps);
            updates.GetEpopDisplayCheckerBoardStatus(board, ref bs);
            // The image-update audit row has result 0, and the checkerboard status reads that as
            // failed.
            Assert.Equal(BounceMarkEpopSwapOutStatus.SwapOutImageFailed, bs);
            Assert.Equal(BounceUpdateRequest.OkGeneral, updates.GetLastEpopPingResult(s, ref pr));
            Assert.Equal(BouncePingStatus.PingSuccessful, pr.status);
            // Comes straight from numberOfUpdates in the ping audit row written above.
            Assert.Equal(4, pr.numberOfUpdates);
            // The overload taking a BouncePingStatus also refuses the unconfigured EPOP.
            Assert.Equal(BounceUpdateRequest.FailedInvalidEpop, updates.GetLastEpopPingResult(loose, ref ps));
        }

        [Fact]
        public void DeviceInformation()
        {
            string s;
            string p = ConfiguredProduct(out s);
            // Links the EPOP to a new antenna row and sets its firmware, pages and LCM columns. It
            // also adds an expected-firmware row whose last three values read back as 1.3.0.
            Sql("INSERT INTO antenna_tbl (serialNumber, name) VALUES ('ZR00000042', 'c42'); " +
                "UPDATE display_tbl SET fw_type = 1, fw_major = 1, fw_minor = 2, fw_build = 3, fw_info = 'rc', maxPages = 6, lcmType = 2, " +
                "antenna_id = (SELECT antenna_id FROM antenna_tbl WHERE serialNumber = 'ZR00000042') WHERE serialNumber = @p0; " +
                "INSERT INTO expected_display_firmware_tbl VALUES (1, 1, 3, 0)", s);
            EpopConfigurationState cs = EpopConfigurationState.Unknown;
            EPOPStatus st = new EPOPStatus();
            EPOPType type = EPOPType.Unknown;
            EPOPProperties props = new EPOPProperties();
            EPOPFirmwareInfo fw = new EPOPFirmwareInfo();
            string server = null;
            List<string> upgrade = new List<string>();
            Assert.Equal(ProductRes.Success, products.GetEpopStatus(s, ref cs));
            Assert.Equal(EpopConfigurationState.FullyConfigured, cs);
            Assert.Equal(ProductRes.Success, products.GetEpopStatus(s, ref st));
            // Built from fw_major, fw_minor and fw_build: 1, 2 and 3.
            Assert.Equal(new Version(1, 2, 3), st.current_firmware);
            Assert.Equal(new Version(1, 3, 0), st.expected_firmware);
            Assert.Equal(ProductRes.Success, products.GetEpopType(s, ref type));
            Assert.Equal(EPOPType.EPOP300, type);
            // The GetEpopType overload taking EPOPProperties reports max_pages from
            // display_tbl.maxPages.
            Assert.Equal(ProductRes.Success, products.GetEpopType(s, ref props));
            Assert.Equal(6, props.max_pages);
            Assert.Equal(ProductRes.Success, products.GetEpopFirmwareVersion(s, ref fw));
            Assert.Equal("rc", fw.info);
            // Reports the serial number of the antenna linked through antenna_id, not its name
            // "c42".
            Assert.Equal(ProductRes.Success, products.GetEpopsLastSuccessfulServer(s, ref server));
            Assert.Equal("ZR00000042", server);
            // The current firmware 1.2.3 is below the expected 1.3.0, so the EPOP is listed for
            // upgrade.
            Assert.Equal(ProductRes.Success, products.GetAllEpopsThatRequireFirmwareUpgrading(ref upgrade));
            Assert.Contains(s, upgrade);
        }

        [Fact]
        public void Images()
        {
            string s;
            string p = ConfiguredProduct(out s);
            Queued(p, "img");
            Bitmap epop = null, displayed = null;
            List<ProductImageSet> set = new List<ProductImageSet>();
            // Succeeds straight after queuing, since it does not depend on display_tbl.image_id.
            Assert.Equal(ProductRes.Success, products.GetEpopImage(s, ref epop));
            // Points the EPOP at the newest stored image, normally the one just queued, so it
            // counts as displayed.
            Sql("UPDATE display_tbl SET image_id = (SELECT MAX(image_id) FROM api_image_tbl) WHERE serialNumber = @p0", s);
            Assert.Equal(ProductRes.Success, products.GetDisplayedEpopImage(s, ref displayed));
            Assert.Equal(PixelFormat.Format1bppIndexed, displayed.PixelFormat);
            // The product has one image, on page One, and the EPOP now shows it, so the set has a
            // single entry with displayed true.
            Assert.Equal(ProductRes.Success, products.GetProductImageSet(p, ref set));
            ProductImageSet one = Assert.Single(set);
            Assert.Equal(EPOPType.EPOP300, one.image_type);
            Assert.True(one.displayed);
            Assert.Equal(Page.One, one.page);
        }

        [Fact]
        public void RfStatistics()
        {
            string s;
            ConfiguredProduct(out s);
            // Every audit row shares bounce_manager_queue_id 7. The image-update row also carries
            // product update id 99, which is how the two FilterUpdateHandle calls below reach the
            // other rows.
            Sql("INSERT INTO audit_antenna_get_epop_stats_tbl (antennaSerialNumber, displaySerialNumber, bounce_manager_queue_id, LQI, RSSI) VALUES ('ZR00000007', @p0, 7, 40, -70); " +
                "INSERT INTO audit_display_image_update_tbl (bounce_manager_queue_id, product_update_id, retries, result) VALUES (7, 99, 2, 1); " +
                "INSERT INTO audit_epop_stats_tbl (antennaSerialNumber, displaySerialNumber, bounce_manager_queue_id, RSSI, LQI) VALUES ('ZR00000007', @p0, 7, -71, 41); " +
                "INSERT INTO audit_antenna_get_ec_stats_tbl (antennaSerialNumber, RSSI) VALUES ('ZR00000007', -72)", s);
            EPOP_RfStatsCommunicatorEnd lastStats = new EPOP_RfStatsCommunicatorEnd();
            List<EPOP_RfStatsCommunicatorEnd> ce = new List<EPOP_RfStatsCommunicatorEnd>(), byHandle = new List<EPOP_RfStatsCommunicatorEnd>();
            List<EPOP_RfStatsEpopEnd> ee = new List<EPOP_RfStatsEpopEnd>(), eeByHandle = new List<EPOP_RfStatsEpopEnd>();
            List<Communicator_RfStats> cs = new List<Communicator_RfStats>();
            Assert.Equal(BounceUpdateRequest.OkGeneral, updates.GetLastEpopRfStatsCommunicatorEnd(s, ref lastStats));
            // Taken from the retries column of the image-update audit row that shares queue id 7.
            Assert.Equal(2, lastStats.update_retry_count);
            Assert.Equal(BounceUpdateRequest.OkGeneral, updates.GetEpopRfStatsCommunicatorEnd(s, ref ce));
            // The communicator-end RSSI comes from audit_antenna_get_epop_stats_tbl (-70), not
            // from audit_epop_stats_tbl (-71). RSSI is a long here.
            Assert.Equal(-70L, Assert.Single(ce).RSSI);
            // Filtering by handle 99 returns the stats joined through queue id 7.
            updates.GetEpopRfStatsCommunicatorEnd_FilterUpdateHandle(99, ref byHandle);
            Assert.Single(byHandle);
            Assert.Equal(BounceUpdateRequest.OkGeneral, updates.GetEpopRfStatsEpopEnd(s, ref ee));
            // The EPOP-end LQI comes from audit_epop_stats_tbl (41), not from the antenna row
            // (40).
            Assert.Equal(41, Assert.Single(ee).LQI);
            updates.GetEpopRfStatsEpopEnd_FilterUpdateHandle(99, ref eeByHandle);
            Assert.Single(eeByHandle);
            // Looked up by communicator serial. The RSSI is the -72 written to
            // audit_antenna_get_ec_stats_tbl.
            Assert.Equal(BounceUpdateRequest.OkGeneral, updates.GetCommunicatorRfStats("ZR00000007", ref cs));
            Assert.Equal(-72L, Assert.Single(cs).RSSI);
        }

        [Fact]
        public void SystemImagesAndTemplates()
        {
            // Two sizes in one set. The queries below show the Configured images are stored in
            // image_id 2 and 3.
            Assert.Equal(SystemRes.Success, system.ReplaceSystemImages(SystemImage.Configured, new List<Bitmap> { Bmp(400, 160), Bmp(320, 240) }));
            Assert.NotNull(Sql("SELECT image FROM api_image_tbl WHERE image_id = 2") as byte[]);
            Assert.NotNull(Sql("SELECT image FROM api_image_tbl WHERE image_id = 3") as byte[]);
            // An empty list is refused.
            Assert.Equal(SystemRes.FailedNoImagesInImageSet, system.ReplaceSystemImages(SystemImage.Configured, new List<Bitmap>()));
            Assert.Equal(SystemRes.Success, system.RestoreAllSystemImagesToDefault());
            // Restoring defaults clears the stored image back to NULL, which Scalar returns as
            // DBNull.Value.
            Assert.Equal(DBNull.Value, Sql("SELECT image FROM api_image_tbl WHERE image_id = 2"));
            string file = Path.GetTempFileName();
            // File.WriteAllText writes UTF-8 without a byte order mark, so "<templates/>" is
            // stored as exactly 12 bytes.
            File.WriteAllText(file, "<templates/>");
            Assert.Equal(SystemRes.Success, system.SetTemplateCollectionFile(file));
            // The row is keyed by the full path passed in, and the file's bytes are stored as they
            // are.
            Assert.Equal(12, ((byte[])Sql("SELECT data FROM template_collection_tbl WHERE name = @p0", file)).Length);
            Assert.Equal(SystemRes.FailedFileNotFound, system.SetTemplateCollectionFile(file + ".none"));
            // Delete empties the whole template table, which the count of 0 confirms.
            Assert.Equal(SystemRes.Success, system.DeleteTemplateCollectionFile());
            Assert.Equal(0, Sql("SELECT COUNT(*) FROM template_collection_tbl"));
        }

        [Fact]
        public void Backup()
        {
            // A GUID makes the folder unique, so the single-file check below sees only this
            // backup.
            string dir = Path.Combine(Path.GetTempPath(), "bounce-backup-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string details = null;
            // A fixed id, so its result is not checked. A repeat add only overwrites the product.
            products.AddProduct("BACKUP-1", "", "");
            Assert.Equal(SystemRes.Success, system.SystemBackup(dir, ref details));
            // The backup writes exactly one gzip file named BounceSystemBackup-*. Its decompressed
            // text contains the product added above.
            string gz = Assert.Single(Directory.GetFiles(dir, "BounceSystemBackup-*.gz"));
            using (StreamReader r = new StreamReader(new GZipStream(File.OpenRead(gz), CompressionMode.Decompress)))
                Assert.Contains("BACKUP-1", r.ReadToEnd());
            // A target folder that does not exist makes the backup fail and fills details with a
            // message.
            Assert.Equal(SystemRes.FailedSystemBackup, system.SystemBackup(Path.Combine(dir, "missing"), ref details));
            Assert.False(string.IsNullOrEmpty(details));
        }

        [Fact]
        public void LoggingDirectory()
        {
            // The API log folder ends in Bounce/API, and it already holds a BounceAPI*.log with
            // the line written when the fixture built the API.
            string dir = system.GetLoggingDirectory(SupportLog.BounceAPI);
            Assert.EndsWith(Path.Combine("Bounce", "API"), dir);
            Assert.Contains(Directory.GetFiles(dir, "BounceAPI*.log"), f => File.ReadAllText(f).Contains("Bounce api construction"));
            // For BounceSOAP an empty string is returned, not a path.
            Assert.Equal("", system.GetLoggingDirectory(SupportLog.BounceSOAP));
        }

        [Fact]
        public void WorkQueueAndRetries()
        {
            string s;
            ConfiguredProduct(out s);
            int ping = -1;
            // Queues work for this EPOP so the queue counts below are not zero.
            updates.PingEpop(s, BounceUpdatePriority.HighPriority, ref ping);
            CurrentQueueInfo all = new CurrentQueueInfo(), one = new CurrentQueueInfo();
            List<QueueDetails> details = new List<QueueDetails>();
            Assert.Equal(SystemRes.Success, system.GetCurrentWorkQueueInfo(ref all));
            // At least one, since queued work left by other tests also counts.
            Assert.True(all.EPOPs_queued >= 1);
            // A serial in valid form that was never added as a communicator.
            Assert.Equal(SystemRes.FailedCommunicatorDoesNotExist, system.GetCurrentWorkQueueInfo("ZR99999999", ref one));
            Assert.Equal(SystemRes.Success, system.GetWorkQueueEpopDetails(s, ref details));
            Assert.Equal(s, Assert.Single(details).epop_serial_number);
            // Only the Period1 fields are set. The action chooses which retry row is written.
            RetrySettings set = new RetrySettings { action = QueueAction.EPOPDisplayImage }, got = new RetrySettings();
            set.config.Period1TimeSpan = 30; set.config.Period1Attempts = 7;
            Assert.Equal(SystemRes.Success, system.SetRetryConfiguration(set));
            Assert.Equal(SystemRes.Success, system.GetRetryConfiguration(QueueAction.EPOPDisplayImage, ref got));
            Assert.Equal(7, got.config.Period1Attempts);
            // got is reused. Reading a different action returns its own stored period of 60,
            // untouched by the set above.
            Assert.Equal(SystemRes.Success, system.GetRetryConfiguration(QueueAction.EPOPImageUpdateAPI, ref got));
            Assert.Equal(60, got.config.Period1TimeSpan);
        }

        [Fact]
        public void Communicators()
        {
            // Example: Next 40 gives "ZE10000040", eight digits after the prefix as the serial
            // checks require.
            string c = "ZE" + (10000000 + fx.Next());
            CommunicatorLocation remote = new CommunicatorLocation { type = CommunicatorType.RemoteEthernet, hostname = "comm1" };
            CommunicatorSettings settings = new CommunicatorSettings();
            List<CommunicatorSettings> all = new List<CommunicatorSettings>();
            int power = 0;
            // Adding the same serial twice fails even when the name differs.
            Assert.Equal(SystemRes.Success, system.AddCommunicator(c, CommunicatorChannel.EU_channel_3, CommunicatorOpMode.UpdateOnly, true, remote, "name-" + c));
            Assert.Equal(SystemRes.FailedCommunicatorAlreadyExists, system.AddCommunicator(c, CommunicatorChannel.EU_channel_3, CommunicatorOpMode.UpdateOnly, true, remote, "other"));
            Assert.Equal(SystemRes.Success, system.ModifyCommunicatorChannel(c, CommunicatorChannel.EU_channel_7));
            Assert.Equal(SystemRes.Success, system.ModifyCommunicatorMode(c, CommunicatorOpMode.UpdateAndConfigure));
            Assert.Equal(SystemRes.Success, system.ModifyCommunicatorEnable(c, false));
            Assert.Equal(SystemRes.Success, system.ModifyCommunicatorName(c, "renamed-" + c));
            Assert.Equal(SystemRes.Success, system.ModifyCommunicatorLocation(c, new CommunicatorLocation { type = CommunicatorType.localUSB, hostname = "" }));
            // One read shows every change made above: channel, mode, enable flag and name.
            Assert.Equal(SystemRes.Success, system.GetCommunicatorSettings(c, ref settings));
            Assert.Equal(CommunicatorChannel.EU_channel_7, settings.channel);
            Assert.Equal(CommunicatorOpMode.UpdateAndConfigure, settings.mode);
            Assert.False(settings.enabled);
            Assert.Equal("renamed-" + c, settings.name);
            Assert.Equal(SystemRes.Success, system.GetAllCommunicators(ref all));
            Assert.Contains(all, a => a.serialNumber == c);
            // 8 is accepted and 11 is refused with FailedInvalidPowerLevel.
            Assert.Equal(SystemRes.Success, system.SetCommunicatorPowerLevel(c, 8));
            Assert.Equal(SystemRes.Success, system.GetCommunicatorPowerLevel(c, ref power));
            Assert.Equal(8, power);
            Assert.Equal(SystemRes.FailedInvalidPowerLevel, system.SetCommunicatorPowerLevel(c, 11));
            // The global level overrides the per-communicator 8, so the next read gives 4.
            Assert.Equal(SystemRes.Success, system.SetGlobalCommunicatorPowerLevel(4));
            system.GetCommunicatorPowerLevel(c, ref power);
            Assert.Equal(4, power);
            Assert.Equal(SystemRes.Success, system.RequestMulticastResync(c));
            Assert.Equal(SystemRes.Success, system.RequestSyncStorm(c));
            // A sync storm request is queued as a row for this communicator's antenna with params1
            // 'SyncStorm'. Exactly one is expected because the serial is fresh.
            Assert.Equal(1, Sql("SELECT COUNT(*) FROM bounce_manager_queue_tbl Q INNER JOIN antenna_tbl A ON A.antenna_id = Q.antenna_id WHERE A.serialNumber = @p0 AND params1 = 'SyncStorm'", c));
            // After removal the other communicator calls report the serial as missing.
            Assert.Equal(SystemRes.Success, system.RemoveCommunicator(c));
            Assert.Equal(SystemRes.FailedCommunicatorDoesNotExist, system.RequestMulticastResync(c));
            Assert.Equal(SystemRes.FailedCommunicatorDoesNotExist, system.RemoveCommunicator(c));
        }

        [Fact]
        public void SystemFlags()
        {
            bool on = false;
            int period = 0, number = 0, delay = 0, pages = 0;
            // Each flag is checked either through its getter or directly in system_tbl.
            Assert.Equal(SystemRes.Success, system.ModifyAuditLoggingSetting(true));
            Assert.Equal(1, Sql("SELECT auditLogs FROM system_tbl"));
            Assert.Equal(SystemRes.Success, system.ModifyImageHistorySetting(true));
            Assert.Equal(1, Sql("SELECT imageHistory FROM system_tbl"));
            Assert.Equal(SystemRes.Success, system.SetDuplicateImageMode(true));
            Assert.Equal(SystemRes.Success, system.GetDuplicateImageMode(ref on));
            Assert.True(on);
            // Duplicate mode is turned off again here. The audit-log, image-history and
            // stats-collection settings are left as this test set them.
            system.SetDuplicateImageMode(false);
            Assert.Equal(SystemRes.Success, system.SetCommunicatorAutoEnableMode(true));
            Assert.Equal(SystemRes.Success, system.GetCommunicatorAutoEnableMode(ref on));
            Assert.True(on);
            Assert.Equal(SystemRes.Success, system.SetEPOPStatsCollection(false));
            Assert.Equal(SystemRes.Success, system.GetEPOPStatsCollection(ref on));
            Assert.False(on);
            Assert.Equal(SystemRes.Success, system.SetMulticastResyncPeriod(120));
            Assert.Equal(SystemRes.Success, system.GetMulticastResyncPeriod(ref period));
            Assert.Equal(120, period);
            Assert.Equal(SystemRes.Success, system.SetBroadcastRetryLevel(3, 50));
            Assert.Equal(SystemRes.Success, system.GetBroadcastRetryLevel(ref number, ref delay));
            Assert.Equal(new[] { 3, 50 }, new[] { number, delay });
            Assert.Equal(SystemRes.Success, system.SetMaxPagesSupported(2));
            Assert.Equal(SystemRes.Success, system.GetMaxPagesSupported(ref pages));
            Assert.Equal(2, pages);
            // Set back to 3, the page count PageLimitFromLicenceDefaults expects to find.
            system.SetMaxPagesSupported(3);
        }

        [Fact]
        public void Licensing()
        {
            // A temp file holding a line shaped like a licence entry. Only its existence and
            // refusal are tested.
            string junk = Path.GetTempFileName();
            File.WriteAllText(junk, "Company,BASES-AAAAA-BBBBB-CCCCC-DDDDD-EEEEE\n");
            List<LicenceKeyLib.LicenceKey.Licence> current = new List<LicenceKeyLib.LicenceKey.Licence>();
            // A path that does not exist is refused before any key handling.
            Assert.Equal(SystemRes.FailedToFindLicenseFile, system.ApplyLicense(junk + ".none"));
            // The system holds no valid key, so no licence file can be applied.
            Assert.Equal(SystemRes.FailedToRetrieveCurrentSystemLicenseKeys, system.ApplyLicense(junk));
            Assert.Equal("", Sql("SELECT lkey FROM license_tbl WHERE ltype = 1"));
            // With no valid key the call fails and leaves the list empty.
            Assert.Equal(SystemRes.FailedUndefined, system.CurrentLicenses(ref current));
            Assert.Empty(current);
        }

        [Fact]
        public void ImageSizeAndFormatRules()
        {
            string s;
            string p = ConfiguredProduct(out s);
            int handle = -1;
            // Right size, wrong format: format is reported.
            Assert.Equal(BounceUpdateRequest.FailedInvalidImageFormat, updates.UpdateProductImage(Bmp(400, 160, PixelFormat.Format24bppRgb), p, "t", ref handle));
            // 1bpp format, but one pixel too wide: size is reported.
            Assert.Equal(BounceUpdateRequest.FailedInvalidImageSize, updates.UpdateProductImage(Bmp(401, 160), p, "t", ref handle));
            // System images have their own size and format rules and report them through
            // SystemRes.
            Assert.Equal(SystemRes.FailedInvalidImageSize, system.ReplaceSystemImages(SystemImage.UnAssigned, new List<Bitmap> { Bmp(100, 100) }));
            Assert.Equal(SystemRes.FailedInvalidImageFormat, system.ReplaceSystemImages(SystemImage.UnAssigned, new List<Bitmap> { Bmp(320, 240, PixelFormat.Format24bppRgb) }));
            // Sizes accepted besides 400x160. Each one is a new image, so each is queued.
            foreach (Size ok in new[] { new Size(160, 400), new Size(320, 240), new Size(640, 240), new Size(224, 90), new Size(240, 96), new Size(480, 360) })
                Assert.Equal(BounceUpdateRequest.OkUpdateQueued, updates.UpdateProductImage(Bmp(ok.Width, ok.Height), p, "t", ref handle));
            // The same image again changes nothing on the EPOPs that already show it.
            Bitmap same = Bmp(400, 160);
            // The first upload of this bitmap is queued like any other.
            updates.UpdateProductImage(same, p, "t", ref handle);
            // Marks the EPOP as showing the newest stored image, which is the one just uploaded.
            Sql("UPDATE display_tbl SET image_id = (SELECT MAX(image_id) FROM api_image_tbl) WHERE serialNumber = @p0", s);
            // Uploading identical pixels again is recognised, and nothing new is queued for the
            // EPOP.
            Assert.Equal(BounceUpdateRequest.OkImageDisplayedNoUpdate, updates.UpdateProductImage(same, p, "t", ref handle));
        }

        [Fact]
        public void SerialNumberPatterns()
        {
            // Built as "EL" plus eight digits from the counter.
            int v2 = 10000000 + fx.Next();
            Assert.Equal(ProductRes.Success, products.AddEpop("EL" + v2));
            // An "EL" serial is stored with rfVersion 2 and antenna_id 2.
            Assert.Equal(new object[] { 2, 2 }, new[] { Sql("SELECT rfVersion FROM display_tbl WHERE serialNumber = @p0", "EL" + v2), Sql("SELECT antenna_id FROM display_tbl WHERE serialNumber = @p0", "EL" + v2) });
            string v3 = Serial();
            products.AddEpop(v3);
            Assert.Equal(3, Sql("SELECT rfVersion FROM display_tbl WHERE serialNumber = @p0", v3));
            // Refused: seven or nine digits after EL, a lowercase prefix, no trailing B, and an
            // empty string.
            foreach (string bad in new[] { "EL1234567", "ab12345678B", "AB12345678", "EL123456789", "" })
                Assert.Equal(ProductRes.FailedArgumentValidation, products.AddEpop(bad));
            int power = 0;
            // Valid form, but never added, so the serial passes the check and the communicator is
            // reported missing.
            Assert.Equal(SystemRes.FailedCommunicatorDoesNotExist, system.GetCommunicatorPowerLevel("ZR12345678", ref power));
            // Wrong prefix letter, seven digits, or a lowercase prefix fail the serial check
            // before any lookup.
            foreach (string bad in new[] { "ZX12345678", "ZR1234567", "ze12345678" })
                Assert.Equal(SystemRes.FailedInvalidCommunicatorSerialNumber, system.GetCommunicatorPowerLevel(bad, ref power));
        }

        [Fact]
        public void PageLimitFromLicenceDefaults()
        {
            // Without a valid licence key the licence defaults allow pages 1 to 3.
            string s;
            string p = ConfiguredProduct(out s);
            int handle = -1, pages = 0;
            int alerts = (int)Sql("SELECT COUNT(*) FROM alert_tbl WHERE alert_type = 9");
            // Page Four is past the limit. Page Three on the next line is accepted.
            Assert.Equal(BounceUpdateRequest.FailedPageNotSupportedBySystem, updates.UpdateProductImage(Bmp(400, 160), p, Page.Four, BounceUpdatePriority.LowPriority, "t", false, ref handle));
            Assert.Equal(BounceUpdateRequest.OkUpdateQueued, updates.UpdateProductImage(Bmp(400, 160), p, Page.Three, BounceUpdatePriority.LowPriority, "t", false, ref handle));
            Assert.Equal(BounceUpdateRequest.FailedPageNotSupportedBySystem, updates.DisplayProductImageBroadcast(Page.Five, BounceUpdatePriority.LowPriority, "t"));
            Assert.Equal(ProductRes.FailedPageNotSupportedBySystem, products.InvalidateProductPage(p, Page.Six));
            // Each of the three refused page requests adds one alert. The accepted page Three
            // request adds none.
            Assert.Equal(alerts + 3, Sql("SELECT COUNT(*) FROM alert_tbl WHERE alert_type = 9"));
            // The setter refuses a page count above the licence limit.
            Assert.Equal(SystemRes.FailedMaxPagesGreaterThanThatSupportedByTheLicenseKey, system.SetMaxPagesSupported(6));
            // Writing 6 directly bypasses the setter. The getter still reports 3, so the licence
            // limit caps what is stored.
            Sql("UPDATE system_tbl SET maxPagesSupported = 6");
            system.GetMaxPagesSupported(ref pages);
            // Restored before the assertion, so a failing assert cannot leave 6 in system_tbl for
            // other tests.
            Sql("UPDATE system_tbl SET maxPagesSupported = 3");
            Assert.Equal(3, pages);
        }

        [Fact]
        public void EpopLimit()
        {
            // Set the limit a decoded base key would set: the display table is full once it holds that many EPOPs.
            FieldInfo max = typeof(Bounce).Assembly.GetType("CALDEZO.Bounce.License").GetField("MaxEpops", BindingFlags.Static | BindingFlags.NonPublic);
            // The product is added before the limit is set, because adding it does not touch
            // display_tbl.
            string p = Product(), s = Serial();
            products.AddProduct(p, "", "");
            // Setting MaxEpops to the current display_tbl row count makes the table count as full.
            max.SetValue(null, (int)Sql("SELECT COUNT(*) FROM display_tbl"));
            try
            {
                Assert.Equal(ProductRes.FailedMaxEpopLimitReached, products.AddEpop(s));
                // Assigning s fails on the limit even though s was never added, so the limit is
                // checked first.
                Assert.Equal(ProductRes.FailedMaxEpopLimitReached, products.AssignEpop(s, p));
                // Greater than zero rather than exact, since earlier limit hits would also have
                // left alerts.
                Assert.True((int)Sql("SELECT COUNT(*) FROM alert_tbl WHERE alert_type = 8 AND localisation_key = 'SYS_ALERT_MAX_NUMBER_OF_EPOPS_REACHED'") > 0);
                // One above the current count leaves room for exactly one more EPOP.
                max.SetValue(null, (int)max.GetValue(null) + 1);
                Assert.Equal(ProductRes.Success, products.AddEpop(s));
            }
            finally
            {
                // Set back to 0 in finally so the limit does not outlast this test, even when an
                // assertion throws.
                max.SetValue(null, 0);
            }
        }
    }
}
