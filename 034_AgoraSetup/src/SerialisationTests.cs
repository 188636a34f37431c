using System;
using System.IO;
using NUnit.Framework;
using System.DirectoryServices;

namespace Agora.Setup
{
	/// <summary>
	/// Test simulston of the Serialisation object
	/// </summary>
    //nUnit.nunit-console --config=debug --include=SerialisationTests Setup.nunit
	[TestFixture]
	public class SerialisationTests
	{
        /// <summary>
        /// Integration tests against a live server; they need a logon and a preseeded product "ss4"
        /// with module 1.
        /// </summary>
        private SetupMain app;
        private Serialisation oSerial;

        public void logon()        
        {
            string err ="";

            // Logs on as the default super user with an empty password.
            string username = "system";
            string password = "";
            app.logon(username, password, ref err);
        }

        /// <summary>
        /// Constructor, this must always be run first...
        /// </summary>
        [OneTimeSetUp] public void constructor()
		{
            string err = "";

            app = new SetupMain(ref err);

            // Connects to the scripting server at nUnitURL. Every other test depends on this setup
            // succeeding.
            app = Agora.Setup.Tests.SetupSession.Open(); // behind the licence gate, on a local engine session
            Assert.AreEqual(err, "");

            logon(); //Login with default super user
            
            oSerial = app.getSerialisationObject(ref err);
            Assert.AreEqual(err, "");
              
        }

        /// <summary>
        /// Destructor call, log off and clean file system.. 
        /// </summary>
        [OneTimeTearDown]
        public void dispose()
        {
            string err = "";

            app.logoff(ref err);

            // File.Delete does not throw when the file is absent, so this cleanup runs whether or
            // not a test created it.
            File.Delete(@"c:\temp\serial.lic");
        }


        /// <summary>
        /// Confirm that we can correctly obtain the product listing.
        /// </summary>
        [Test] public void getProductList()
        {
            string err= "";

            Agora.Engine.csDtoProductItem[] items =  oSerial.getProductList(ref err);
           
            //check no errors have occured and the product list items have somehow been populated
            Assert.IsTrue(err == "");
            Assert.IsNotNull(items);
            Assert.IsTrue(items.Length > 0);
        }

        /// <summary>
        /// Confirm that we can correctly obtain the product, we assume that the product
        /// here is preseeded via the install process.
        /// </summary>
        [Test] public void getProduct()
        {
            string err= "";

            // Relies on the install process having seeded product "ss4". The code check ignores
            // case, like the lookup.
            Agora.Engine.csDtoProductItem item =  oSerial.getProduct("ss4", ref err);
           
            //check no errors have occured and the product list items have somehow been populated
            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            Assert.IsTrue(item.Code.ToLower() == "ss4".ToLower());

        }

        /// <summary>
        /// Confirm that we pick up error's when specifying something random
        /// </summary>
        [Test]
        public void getNonExistantProduct()
        {
            string err = "";

            Agora.Engine.csDtoProductItem item = oSerial.getProduct("NunitProduct", ref err);

            //check we did recieve an error and the product returned is null
            Assert.IsFalse(err == "");
            Assert.IsNull(item);
        }

        /// <summary>
        /// Confirm that we can catch a specific module for a given product.
        /// </summary>
        [Test]
        public void getProductModule()
        {
            string err = "";

            Agora.Engine.csDtoProductModuleItem item = oSerial.getProductModule("ss4", 1, ref err);

            //check no errors, the object is ok, and it's module id is what we have specified
            Assert.IsTrue(err == "");
            Assert.IsNotNull(item);
            Assert.IsTrue(item.ModuleId == 1);
        }

        /// <summary>
        /// Confirm that we catch errors if we have passed a wrong product key.
        /// </summary>
        [Test]
        public void getInvalidProductIDModule()
        {
            string err = "";

            Agora.Engine.csDtoProductModuleItem item = oSerial.getProductModule("NunitProduct", 1, ref err);

            //check we did recieve an error and the product returned is null
            Assert.IsFalse(err == "");
            Assert.IsNull(item);
        }

        /// <summary>
        /// Confirm that we catch errors if we have a wrong module id requested/.
        /// </summary>
        [Test]
        public void getInvalidModuleIDModule()
        {
            string err = "";

            // -1 matches no module, so this exercises the module-not-found branch for an existing
            // product.
            Agora.Engine.csDtoProductModuleItem item = oSerial.getProductModule("ss4", -1, ref err);

            //check we did recieve an error and the product returned is null
            Assert.IsFalse(err == "");
            Assert.IsNull(item);
        }

        /// <summary>
        /// Confirm the behaviour of how the server will respond to both or the call
        /// invalid - it should stop at the first error. It should error.
        /// </summary>
        [Test]
        public void getInvalidBothIDsModule()
        {
            string err = "";

            // The product lookup fails first, so the error is the product-not-found message and
            // the module ID is never checked.
            Agora.Engine.csDtoProductModuleItem item = oSerial.getProductModule("NunitProduct", -1, ref err);

            //check we did recieve an error and the product returned is null
            Assert.IsFalse(err == "");
            Assert.IsNull(item);
        }

        /// <summary>
        /// Write the current serial list onto disk ready for serial downloading
        /// onto another machine ready for edit. There are a selection of different
        /// calls to the function in which to enable the site to change what products
        /// are actually readally serialised on the machine.
        /// </summary>
        [Test]
        public void WriteSerialisationToDisk()
        {
            string err = "";

            // An empty password and restriction are passed. The test checks only that the file
            // exists, not its contents.
            oSerial.writeSerialisationToDisk(@"c:\temp\serial.lic", "", "", ref err);

            Assert.IsTrue(err == "");
            Assert.IsTrue(File.Exists(@"c:\temp\serial.lic") == true);

            File.Delete(@"c:\temp\serial.lic");

        }


        /// <summary>
        /// Clears and restores the whole serialisation object to that functionality
        /// is not damaged.
        /// </summary>
        [Test]
        [Ignore("Do not attempt to load a serialisation on the production environment")]
        public void ReadSerialisationFromDisk()
        {
            string err = "";

            Agora.Engine.csDtoProductModuleItem module =
                    this.oSerial.getProductModule("mpr", 1, ref err);

            //check no errors, the object is ok, and it's module id is what we have specified
            Assert.IsTrue(err == "");
            Assert.IsNotNull(module);
            Assert.IsTrue(module.ModuleId == 1);

            oSerial.writeSerialisationToDisk(@"c:\temp\serial.lic", "", "", ref err);

            Assert.IsTrue(err == "");
            Assert.IsTrue(File.Exists(@"c:\temp\serial.lic") == true);

            oSerial.readSerialisationFromDisk(@"c:\temp\serial.lic", true, ref err);
            
            Assert.IsTrue(err == "");

            //confirm the data is back in Agora..

            Agora.Engine.csDtoProductModuleItem module2 =
                    this.oSerial.getProductModule("mpr", 1, ref err);

            //check no errors, the object is ok, and it's module id is what we have specified
            Assert.IsTrue(err == "");
            Assert.IsNotNull(module2);
            Assert.IsTrue(module2.ModuleId == 1);

            Assert.AreEqual(module.AuthorProductRegistration, module2.AuthorProductRegistration);
            Assert.AreEqual(module.ExpiryDate, module2.ExpiryDate);
            Assert.AreEqual(module.SerialKey, module2.SerialKey);
            Assert.AreEqual(module.SoftwareSupplier, module2.SoftwareSupplier);
            Assert.AreEqual(module.UserConcurrentMode, module2.UserConcurrentMode);
            Assert.AreEqual(module.UserAllocUnlimited, module2.UserAllocUnlimited);
            for(int i =0; i<20; i++)
            {
                // Dates are compared as OLE automation values, so they must survive the file round
                // trip at that precision.
                Assert.AreEqual(module.Application[i].ExpiryDate.ToOADate(), module2.Application[i].ExpiryDate.ToOADate());
                Assert.AreEqual(module.Application[i].UserMax, module2.Application[i].UserMax);    
            }


            File.Delete(@"c:\temp\serial.lic");
        }
        /// <summary>
        /// Confirm that we can edit serial info
        /// </summary>
        [Test]
        [Ignore("Do not attempt to load a serialisation on the production environment")]
        public void modifySerialisation()
        {
            string err = "";
            
            Agora.Engine.csDtoProductModuleItem module =
                 this.oSerial.getProductModule("mpr", 1, ref err);

            //check no errors, the object is ok, and it's module id is what we have specified
            Assert.IsTrue(err == "");
            Assert.IsNotNull(module);
            Assert.IsTrue(module.ModuleId == 1);

            //swap out the machine serial for the application serial
            //less mathematics required to perform the swap
            string serialKeyOld = module.SerialKey;
            module.Application[18].UserMax = 100;
            // The serial key is written back unchanged, so only the user maximum differs when
            // validation runs.
            module.SerialKey = serialKeyOld;

            oSerial.saveModuleSerialisation(module, ref err);
            Assert.IsTrue(err == "");

            module = this.oSerial.getProductModule("mpr", 1, ref err);

            //check no errors, the object is ok, and it's module id is what we have specified
            Assert.IsTrue(err == "");
            Assert.IsNotNull(module);
            Assert.IsTrue(module.ModuleId == 1);

            Assert.IsTrue((module.Application[18].UserMax == 100));

        }
	}
}
