using System;
using System.IO;
using System.Windows.Forms;
using System.DirectoryServices;

namespace Agora.Setup
{
    /// <summary>
    /// Serialisarion object which can be created from within LsSetup.exe, contains
    /// all necessary functionality for serialising Agora with LSS.Lic files, or
    /// directly via the fenteno class.
    /// </summary>
    public class Serialisation
    {
        /// <summary>
        /// Wraps licence listing, editing, clearing, export and import against one server
        /// connection. productList caches the visible products and is rebuilt after each change.
        /// </summary>
        private Agora.Gateway.csAgora oAgora;
        private Agora.Engine.csAgora oLocalAgora;
        public Agora.Gateway.csCulture oCulture;
        private System.Collections.ArrayList productList;

        public System.Drawing.Icon icon;

        /// <summary></summary>
        /// <param name="oAgora">Pass in an instance of an Agora object</param>
        /// <param name="err">Description of error occurs</param>
        public Serialisation(Agora.Gateway.csAgora oAgora, ref string err)
        {
            // The constructor never throws for a listing failure; it reports it through err and
            // leaves productList empty.
            err = "";

            this.oAgora = oAgora;
            oCulture = oAgora.Culture;
            oLocalAgora = oAgora.LocalClient;
            productList = new System.Collections.ArrayList();

            refreshProductList(ref err);
        }

        /// <summary>
        /// Provides an array of csDtoProductItem objects which represent the serialisation
        /// options avaiable on the Agora machine. Each item will completly define the product
        /// and all supporting modules, even if that module has no serialisation against it.
        /// This array of objects can be used to browse through the serialisation options available.
        /// </summary>
        /// <param name="err">Description of error occurs</param>
        /// <returns></returns>
        public Agora.Engine.csDtoProductItem[] getProductList(ref string err)
        {
            err = "";
            try
            {
                // productList is created in the constructor and only cleared afterwards, so after
                // a failed refresh this returns an empty array, not null.
                if (productList == null)
                {
                    err = oCulture.TransMes("@DRE_T_TARGERR", "@PROD_DET", "", "", "");
                    return null;      
                }

                // The element type must be passed so ToArray returns a typed array that can be
                // cast.
                return (Agora.Engine.csDtoProductItem[]) productList.ToArray(typeof(Agora.Engine.csDtoProductItem));
            }
            catch (System.Exception x)
            {
                err = x.Message;
                return null;
            }
            

        }

        /// <summary>
        /// Provides the product object by the string id provided by the parish. Useful
        /// for getting the specification of external system, eg, virtual applications.
        /// </summary>
        /// <param name="productID"></param>
        /// <param name="err">Description of error occurs</param>
        /// <returns></returns>
        public Agora.Engine.csDtoProductItem getProduct(string productID, ref string err)
        {

            try
            {

                for (int i = 0; i < productList.Count; i++)
                {
                    Agora.Engine.csDtoProductItem dtoprod = (Agora.Engine.csDtoProductItem)productList[i];
                    // The product code match ignores case, so "SS4" and "ss4" find the same
                    // product.
                    if (dtoprod.Code.ToLower() == productID.ToLower())
                    {
                        return (Agora.Engine.csDtoProductItem)productList[i];
                    }
                }

                err = oCulture.TransMes("@NOT_FOUND%", "@PRODUCT", productID, "", "");
                return null;

            }
            catch (System.Exception x)
            {
                err = x.Message;
                return null;
            }
        }

        /// <summary>
        /// Provides the module object for one inside a product, requires the product id as 
        /// known by the parish. Useful for obtaining module objects for external systems, eg
        /// virtual applications.
        /// </summary>
        /// <param name="productID"></param>
        /// <param name="moduleID"></param>
        /// <param name="err">Description of error occurs</param>
        /// <returns></returns>
        public Agora.Engine.csDtoProductModuleItem getProductModule(string productID, short moduleID, ref string err)
        {

            try
            {

                for (int i = 0; i < productList.Count; i++)
                {
                    Agora.Engine.csDtoProductItem dtoprod = (Agora.Engine.csDtoProductItem)productList[i];
                    // The first product with a matching code ends the search. If its module is
                    // missing, no later product is checked.
                    if (dtoprod.Code.ToLower() == productID.ToLower())
                    {
                        for (int j = 0; j < dtoprod.Modules.Item.Length; j++)
                            if (dtoprod.Modules.Item[j].ModuleId == moduleID)
                                return dtoprod.Modules.Item[j];

                        // The error names the module, which tells the caller the product itself
                        // was found.
                        err = oCulture.TransMes("@NOT_FOUND%", "@MODULE", Convert.ToString(moduleID), "", "");

                        return null;
                    }
                }

                err = oCulture.TransMes("@NOT_FOUND%", "@PRODUCT", productID, "", "");
                return null;

            }
            catch (System.Exception x)
            {
                err = x.Message;
                return null;
            }
        }

        /// <summary>
        /// Sets the loadded application icon, this is used in dialogs
        /// </summary>
        /// <param name="i"></param>
        public void setIcon(System.Drawing.Icon i)
        {
            this.icon = i;
        }

        /// <summary>
        /// Will clear ALL the serialisation currently loaded onto the 
        /// Agora server
        /// </summary>
        /// <param name="prompt">Whether or not to show a prompt</param>
        public void serialisationClearAll(bool prompt)
        {
            string err = "";

            // With prompt false, everything is cleared with no confirmation. Declining the prompt
            // skips the refresh.
            if (prompt)
            {
                if (MessageBox.Show(oCulture.TransMesPlus("@CLEAR_ALL"),oCulture.TransMesPlus("@CONFIRM"),MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    oAgora.Fenteno.Product.SerializeClearAll();
                }
                else
                {
                    return;
                }
            }
            else
            {
                oAgora.Fenteno.Product.SerializeClearAll();
            }

            // The cache is rebuilt so later lookups show the cleared state. Any refresh error is
            // dropped.
            refreshProductList(ref err);
        }

        /// <summary>
        /// Saves a particular product module's serialisation to the database, but will
        /// not write it to the disk. see <code>writeSerialisationToDisk()</code>
        /// </summary>
        /// <param name="mod">Description of module to save</param>
        /// <param name="err">Description of error occurs</param>
        public void saveModuleSerialisation(Agora.Engine.csDtoProductModuleItem mod, ref string err)
        {
            err = "";
            // Editing is refused in web service mode before anything is validated or written.
            if(oAgora.System.WebServiceMode)
            {
        		err = "Cannot edit serialisation details over a remote connection";
                return;
            }
            
            // Locked modules skip serial validation and are saved as they are. Other modules are
            // saved only if validation leaves err empty.
            if (mod.Category != Agora.Engine.LS_PRODUCT_SERIAL_MODULE_CAT.LS_PRODUCT_SERIAL_MODULE_LOCKED)
            {
                oAgora.Fenteno.Product.SerializeFentenoValidation(ref mod, ref err);
                if (err != "") return;
            }
            oAgora.Fenteno.Product.SerializeModule(ref mod);
            // The refresh resets err to "", so only a refresh failure is reported after a
            // successful save.
            refreshProductList(ref err);
        }


        /// <summary>
        /// Exports the currently loaded serialisation to an disk - ask user for path, etc.
        /// </summary>
        /// <param name="err">Description of error occurs</param>
        public void writeSerialisationToDisk(ref string err)
        {
            try
            {
                FileDialog fdSerialisation = new SaveFileDialog();
                string fileName = "";

                fdSerialisation.Filter = "Vision License File (*.lic)|*.lic";
                fdSerialisation.CheckPathExists = true;
                fdSerialisation.Title = oCulture.TransMesPlus("@FILESAVE&");


                // Cancelling either prompt returns with err unchanged, so the caller cannot tell
                // it apart from success.
                if (fdSerialisation.ShowDialog() == DialogResult.OK)
                    fileName = fdSerialisation.FileName;
                else
                    return;


                // collect the password
                string password = "";
                // One input dialog is reused for both the password and the restriction prompts. It
                // is disposed on every exit path after it is created.
                frmSerialisationInput i = new frmSerialisationInput();
                i.Icon = icon;
                i.VALUE = password;
                i.Text = oCulture.TransMesPlus("@PASSWORD");
                i.LABEL = oCulture.TransMesPlus("@PASSWORD");

                System.Windows.Forms.Form ioInputFn = i;
                oCulture.TransWindowsForm(ref ioInputFn, oCulture.Language);

                if (i.ShowDialog() == DialogResult.Cancel)
                {
                    i.Dispose();
                    return;
                }

                password = i.VALUE;

                // collect the restriction domain\user
                string lockUser = Environment.UserName;
                // Default restriction offers both forms, separated by ';'. For user "u" in domain
                // "D" this gives "u;D/u".
                if (Environment.UserDomainName != "")
                {
                    lockUser = lockUser + ";" + Environment.UserDomainName + "/" + Environment.UserName;
                }

                i.Icon = icon;
                i.VALUE = lockUser;
                i.Text = "Restrict to Domain or User";
                i.LABEL = "Restrict to Domain or User";

                ioInputFn = i;
                oCulture.TransWindowsForm(ref ioInputFn, oCulture.Language);

                if (i.ShowDialog() == DialogResult.Cancel)
                {
                    i.Dispose();
                    return;
                }

                lockUser = i.VALUE;
                i.Dispose();

                // then write the license file
                this.writeSerialisationToFile(fileName, password, lockUser, ref err);

            }
            catch (System.Exception x)
            {
                err = x.Message;
            }
           
        }


        /// <summary>
        /// Exports the currently loaded serialisation to the given file, with the
        /// password and lock/domain specifics given by function variable.
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="password"></param>
        /// <param name="lockUser"></param>
        /// <param name="err">Description of error occurs</param>
        public void writeSerialisationToDisk(string fileName, string password, string lockUser, ref string err)
        {
            try
            {
                writeSerialisationToFile(fileName, password, lockUser, ref err);
            }
            catch (System.Exception x)
            {
                err = x.Message;
            }
        }


        /// <summary>
        /// Reads in a serialisation package from disk - will ask for directory.
        /// If autoUpdate is not set to TRUE, it will open up a view designed
        /// for choosing what serialisation on the disk will be loaded up onto
        /// the Agora server.
        /// </summary>
        /// <param name="autoUpdate">Does the user get to chose or just do it within the Agora server.</param>
        /// <param name="err">Description of error occurs</param>
        public void readSerialisationFromDisk(bool autoUpdate, ref string err)
        {
            try
            {
                FileDialog fdSerialisation = new OpenFileDialog();
                string fileName = "";

                fdSerialisation.Filter = "Vision License File (*.lic)|*.lic";
                fdSerialisation.CheckPathExists = true;
                fdSerialisation.Title = oCulture.TransMesPlus("@FILEOPEN&");


                if (fdSerialisation.ShowDialog() == DialogResult.OK)
                    fileName = fdSerialisation.FileName;
                else
                    return;

                // Cancelling the open dialog returns without setting err.
                this.readSerialisationFromDisk(fileName, autoUpdate, ref err);

            }
            catch (System.Exception x)
            {
                err = x.Message;
            }

        }

        /// <summary>
        /// Reads in a serialisation package from the given file.
        /// If autoUpdate is not set to TRUE, it will open up a view designed
        /// for choosing what serialisation on the disk will be loaded up onto
        /// the Agora server.
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="autoUpdate"></param>
        /// <param name="err">Description of error occurs</param>
        public void readSerialisationFromDisk(string fileName, bool autoUpdate, ref string err)
        {
            LsSerialWork data = this.readSerialisationFromFile(fileName, ref err);
            if (data == null)
                return;


            // In the dialog path, the user's checkbox choices set the selected flags. Cancelling
            // loads nothing.
            if (!autoUpdate)
            {
                frmSerialisationLoad fLoad = new frmSerialisationLoad(this);
                fLoad.setSerialisationList(data);

                System.Windows.Forms.Form ioInputFn = fLoad;
                oCulture.TransWindowsForm(ref ioInputFn, oCulture.Language);


                if (fLoad.ShowDialog() == DialogResult.Cancel)
                    return;

                data = fLoad.getSerialisationList();
                fLoad.Dispose();

            }
            else
            {
                // Automatic mode loads every module that exists on the server and skips the rest.
                for (int i = 0; i < data.details.count; i++)
                {
                    data.details.item[i].selected = 
                        this.getIsModuleValid(data.details.item[i]);
                }
            }

            // This check runs after the selection step, so in remote mode the dialog can still
            // appear before the import is refused.
            if (oAgora.System.WebServiceMode)
            {
                err = "Cannot edit serialisation details over a remote connection";
                return;
            }
            
            for (int i = 0; i < data.details.count; i++)
            {
                if (data.details.item[i].selected)
                {
                    Agora.Engine.csDtoProductModuleItem module =
                     this.getProductModule(data.details.item[i].productCode, data.details.item[i].moduleID, ref err);

                    // Always builds 20 application slots; the file entry must hold at least 20
                    // appExpiryDate and userMax values.
                    module.Application = new Agora.Engine.csDtoProductModuleAppItem[20];
                    for (int x = 0; x < 20; x++)
                    {
                        module.Application[x] = new Agora.Engine.csDtoProductModuleAppItem();
                        // appExpiryDate is stored as object and must hold a DateTime for this
                        // cast.
                        module.Application[x].ExpiryDate = (DateTime)(data.details.item[i].appExpiryDate[x]);
                        module.Application[x].UserMax = data.details.item[i].userMax[x];
                    }

                    module.AuthorProductRegistration = data.details.item[i].AuthorProductRegistration;
                    module.BrandID = data.details.item[i].brandID;
                    module.Description = data.details.item[i].description;
                    module.ExpiryDate = data.details.item[i].expiryDate;
                    module.Licensee = data.details.item[i].licensee;
                    module.LicenseeNo = data.details.item[i].licenseeNo;
                    module.ModuleId = data.details.item[i].moduleID;
                    module.SerialID = data.details.item[i].serialID;
                    module.SerialKey = data.details.item[i].serialKey;
                    module.SoftwareSupplier = data.details.item[i].softwareSupplier;
                    module.UserConcurrentMode = data.details.item[i].userConcurrentMode;
                    // Always 40 flags; a file entry with more than 40 sub-module flags overflows
                    // this copy.
                    module.SubModuleEnabled = new bool[40];
                    for (int x = 0; x < data.details.item[i].subModuleEnabled.Length; x++)
                        module.SubModuleEnabled[x] = data.details.item[i].subModuleEnabled[x];

                    // A lookup error from getProductModule stops the import here. Modules already
                    // saved in this loop stay saved.
                    if (err != "")
                    {
                        MessageBox.Show(err, "Serialisation Error");
                        return;
                    }

                    // As in saveModuleSerialisation, locked modules bypass serial validation.
                    if (module.Category != Agora.Engine.LS_PRODUCT_SERIAL_MODULE_CAT.LS_PRODUCT_SERIAL_MODULE_LOCKED)
                    {
                        oAgora.Fenteno.Product.SerializeFentenoValidation(ref module, ref err);
                        if (err != "")
                        {
                            MessageBox.Show(err, "Serialisation Error");
                            return;
                        }
                    }

                    oAgora.Fenteno.Product.SerializeModule(ref module);
                }
            }

        }

        /// <summary>
        /// Checks whether a certain module is valid by looking at the serialised products
        /// currently loaded onto the Agora server
        /// </summary>
        /// <param name="module"></param>
        /// <returns>True if the module can be lsettled</returns>
        internal bool getIsModuleValid(LsSerialModulesItem module)
        {
            string err = "";
            Agora.Engine.csDtoProductItem[] product = this.getProductList(ref err);
            // A failed product listing throws, so a load dialog or import built on this check
            // stops with that message.
            if(err != "")
                throw new System.Exception(err);

            for (int i = 0; i < product.Length; i++)
            {
                if (product[i].Code == module.productCode)
                {
                    for (int j = 0; j < product[i].Modules.Item.Length; j++)
                    {
                        if (product[i].Modules.Item[j].ModuleId == module.moduleID)
                            return true;
                    }
                }
            }

            return false;

        }


        /// <summary>
        /// Updates the internal arraylist that describes the Agora serialisation on the
        /// attached Agora server.
        /// </summary>
        /// <param name="err">A description of the error which occurs.</param>
        private void refreshProductList(ref string err)
        {
            err = "";
            try
            {
                // Cleared first, so a failed fetch leaves an empty cache rather than stale data.
                productList.Clear();

                Agora.Engine.csDtoProductList dtoProductList =  oAgora.Fenteno.Product.ListGet(true, true, false, false);
                if (dtoProductList == null) 
                {
                    err = oCulture.TransMes("@DRE_T_TARGERR", "@PROD_DET", "", "", "");
                    return;
                }
                if (dtoProductList.Item == null)
                {
                    err = oCulture.TransMes("@DRE_T_TARGERR", "@PROD_DET", "", "", "");
                    return;
                }
                
                for (int i = 0; i < dtoProductList.Item.Length; i++)
                {
                    // Hidden products are left out of the cache, so every lookup, export and
                    // validity check ignores them.
                    if (dtoProductList.Item[i].IsVisible)
                    {
                        productList.Add(dtoProductList.Item[i]);
                    }
                }
            }
            catch (System.Exception x)
            {
                err = x.Message;
            }                
        }


        /// <summary>
        /// Exports the currently loaded serialisation to an disk
        /// </summary>
        /// <param name="fileName">Description of output file</param>
        /// <param name="password">Password required to load LS Settle</param>
        /// <param name="lockUser">Whether or not to lock the license to a user or network domain</param>
        /// <param name="err">Description of error occurs</param>
        private void writeSerialisationToFile(string fileName, string password, string lockUser, ref string err)
        {
            // Refreshes first so the export reflects the server state, not the cached list.
            try
            {
                refreshProductList(ref err);
                if(err != "")
                    throw new System.Exception(err);

                int moduleCount = 0;
                int j, k;
                Agora.Engine.csDtoProductItem dtoProdItem;

                // The first pass only counts modules so the item array can be sized exactly. The
                // count is stored as a short.
                for (j = 0; j < productList.Count; j++)
                {
                    dtoProdItem = (Agora.Engine.csDtoProductItem)productList[j];

                    for (k = 0; k < dtoProdItem.Modules.Item.Length; k++)
                    {
                        moduleCount++;
                    }
                }

                // definition

                LsSerialWork serialWork = new LsSerialWork();
                serialWork.dataHeader1 = new LsSerialDataHeader();
                serialWork.dataHeader1.dataType = 1;
                serialWork.dataHeader1.index = 0;
                serialWork.dataHeader1.tag = "RENVEREX-SERIAL-DATA-HEADER";
                serialWork.dataHeader2 = new LsSerialDataHeader();
                serialWork.dataHeader2.dataType = 99;
                serialWork.dataHeader2.index = 0;
                serialWork.dataHeader2.tag = "RENVEREX-SERIAL-DATA-HEADER";
                serialWork.fileHeader = new LsSerialFileHeader();
                serialWork.fileHeader.brandID = 1;
                serialWork.fileHeader.comments = "";
                serialWork.fileHeader.createdBy = System.Environment.UserName;
                serialWork.fileHeader.createdOn = System.DateTime.Now;
                serialWork.fileHeader.fileType = "RENVEREX-SERIAL-FILE-HEADER";
                serialWork.fileHeader.fileVersion = 1;
                // The file-level licensee number comes from the first module of the first product.
                // This needs at least one product with at least one module.
                if (((Agora.Engine.csDtoProductItem)productList[0]).Modules.Item[0].LicenseeNo == null)
                    serialWork.fileHeader.licenceeNo = "";
                else
                    serialWork.fileHeader.licenceeNo = ((Agora.Engine.csDtoProductItem)productList[0]).Modules.Item[0].LicenseeNo;
                serialWork.fileHeader.minimumAgoraVersion = "6.0.3";
                serialWork.fileHeader.password = password;
                serialWork.fileHeader.reserved1 = 0;
                serialWork.fileHeader.reserved2 = "";
                serialWork.fileHeader.reserved3 = "";
                serialWork.fileHeader.reserved4 = System.DateTime.MinValue;
                serialWork.fileHeader.restrictToDomainOrUser = lockUser;
                serialWork.details = new LsSerialModules();
                serialWork.details.count = (short)moduleCount;
                serialWork.details.item = new LsSerialModulesItem[moduleCount];
                serialWork.details.reserved1 = 0;
                serialWork.details.reserved2 = "";
                serialWork.details.reserved3 = "";
                serialWork.details.reserved4 = System.DateTime.MinValue;

                // add modules

                moduleCount = 0;

                int i;
                for (i = 0; i < productList.Count; i++)
                {
                    dtoProdItem = (Agora.Engine.csDtoProductItem)productList[i];
                    Agora.Engine.csDtoProductModuleItem mod;

                    int l;

                    for (j = 0; j < dtoProdItem.Modules.Item.Length; j++)
                    {
                        mod = dtoProdItem.Modules.Item[j];
                        serialWork.details.item[moduleCount] = new LsSerialModulesItem();
                        // 200 slots are allocated; only the first Application.Length are filled
                        // and the rest stay null.
                        serialWork.details.item[moduleCount].appExpiryDate = new object[200]; 
                        
                        for(k = 0; k < mod.Application.Length; k++)
                            serialWork.details.item[moduleCount].appExpiryDate[k] = (mod.Application[k].ExpiryDate);
                        
                        serialWork.details.item[moduleCount].AuthorProductRegistration = mod.AuthorProductRegistration;
                        if (serialWork.details.item[moduleCount].AuthorProductRegistration == null) serialWork.details.item[moduleCount].AuthorProductRegistration = "";
                        serialWork.details.item[moduleCount].brandID = mod.BrandID;
                        serialWork.details.item[moduleCount].comments = "";
                        serialWork.details.item[moduleCount].createdBy = System.Environment.UserName;
                        serialWork.details.item[moduleCount].description = dtoProdItem.Description + " / " + mod.Description;
                        serialWork.details.item[moduleCount].expiryDate = mod.ExpiryDate;
                        serialWork.details.item[moduleCount].licensee = mod.Licensee;
                        if (serialWork.details.item[moduleCount].licensee == null) serialWork.details.item[moduleCount].licensee = "";
                        serialWork.details.item[moduleCount].licenseeNo = mod.LicenseeNo;
                        if (serialWork.details.item[moduleCount].licenseeNo == null) serialWork.details.item[moduleCount].licenseeNo = "";
                        serialWork.details.item[moduleCount].moduleID = mod.ModuleId;
                        serialWork.details.item[moduleCount].productCode = dtoProdItem.Code;
                        serialWork.details.item[moduleCount].reserved1 = 0;
                        serialWork.details.item[moduleCount].reserved3 = "";
                        serialWork.details.item[moduleCount].reserved4 = System.DateTime.MinValue;
                        serialWork.details.item[moduleCount].serialID = mod.SerialID;
                        serialWork.details.item[moduleCount].serialKey = mod.SerialKey;
                        if (serialWork.details.item[moduleCount].serialKey == null) serialWork.details.item[moduleCount].serialKey = "";
                        serialWork.details.item[moduleCount].softwareSupplier = mod.SoftwareSupplier;
                        if (serialWork.details.item[moduleCount].softwareSupplier == null) serialWork.details.item[moduleCount].softwareSupplier = "";
                        
                        serialWork.details.item[moduleCount].subModuleEnabled = mod.SubModuleEnabled;
                        serialWork.details.item[moduleCount].userConcurrentMode = mod.UserConcurrentMode;

                        // Bounded by the length of userMax in LsSerialModulesItem, so
                        // mod.Application must be at least that long.
                        for (l = 0; l < serialWork.details.item[moduleCount].userMax.Length; l++)
                            serialWork.details.item[moduleCount].userMax[l] = mod.Application[l].UserMax;
                        

                        // moduleCount now serves as the write index. It was reset to 0 after
                        // sizing, so both passes must visit modules in the same order.
                        moduleCount++;
                    }
                }

                // fire
                SerialisationFile lsFile = new SerialisationFile(oCulture);
                lsFile.setData(serialWork);

                lsFile.writeFile(fileName, ref err);
                if (err != "")
                    throw new System.Exception(err);
            }
            catch (System.Exception x)
            {
                // Exceptions, including those rethrown from err, end up in err after being logged
                // to the console.
                System.Console.WriteLine(x.Message);
                System.Console.WriteLine(x.StackTrace);
                err = x.Message;
            }
        }

        /// <summary>
        /// Reads in a serialisation package from a LSS.lic file, and returns
        /// it in the structure of LsSerialWork
        /// </summary>
        /// <param name="filename">Description of output file</param>
        /// <param name="err">Description of error occurs</param>
        /// <returns></returns>
        private LsSerialWork readSerialisationFromFile(string filename, ref string err)
        {
            try
            {
                SerialisationFile lsFile = new SerialisationFile(oCulture);
                lsFile.readFile(filename, ref err);
                // A read error returns null so the caller stops before any module is touched.
                if(err != "")
                    return null;
                return lsFile.getData();
            }
            catch (System.Exception x)
            {
                err = x.Message;
                return null;
            }
        }
    }
}
