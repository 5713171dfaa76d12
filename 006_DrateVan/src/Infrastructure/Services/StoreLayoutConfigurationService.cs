/*
 * Keeps named store layouts as rows holding a JSON string. Each save adds a new row stamped with
 * DateTime.Now as its version, and rows sharing a name form that layout's history. At most one row
 * is meant to carry the Active flag, and the live layout is read, switched and saved by first
 * finding that row; the reads that use SingleOrDefault throw when more than one row is flagged.
 * Writers change loaded entities through the shared repository and then call Save once. The two
 * saving methods wrap this in a serializable TransactionScope, so pruning to ten versions and the
 * flag changes commit together.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DrateVan.Models.Layout;
using DrateVan.Infrastructure.Repositories;
using System.Linq.Expressions;
using System.Web;
using System.Transactions;
using DrateVan.Models;

namespace DrateVan.Infrastructure.Services
{
    public class StoreLayoutConfigurationService : IStoreLayoutConfigurationService
    {
        /// <summary>
        /// The single repository every method reads and writes through; methods change loaded
        /// entities and then call Save on it to persist them.
        /// </summary>
        private IGenericRepository<StoreLayoutConfiguration> storeLayoutConfRepo;

        public StoreLayoutConfigurationService(IGenericRepository<StoreLayoutConfiguration> _storeLayoutConfRepo)
        {
            storeLayoutConfRepo = _storeLayoutConfRepo;
        }

        /**
         * Връща списъка с конфигурации
         * */
        public List<StoreLayoutConfiguration> StoredConfigurations()
        {
            // Distinct keeps the first row of each group the comparer treats as equal, in the
            // order GetAll returns them, so a kept row need not be the newest or the active one.
            var layoutComparer = new StoreLayoutConfigurationComparer();
            var list = storeLayoutConfRepo
                .GetAll()
                .ToList()
                .Distinct(layoutComparer)
                .ToList();

            // When no row is active, the reduced list is returned as it is.
            var activeConfiguration = storeLayoutConfRepo.FindBy(e => e.Active == true).FirstOrDefault();
            if (activeConfiguration != null)
            {
                // Every remaining row with the active row's name is dropped and the active row
                // itself is added back, so that name is shown through its active version whichever
                // row Distinct had kept.
                list.RemoveAll(delegate(StoreLayoutConfiguration e) { return e.Name.Equals(activeConfiguration.Name); });
                list.Add(activeConfiguration);
            }

            // Newest version first; of two rows dated 10:00 and 11:00, the 11:00 row comes out on
            // top.
            return list.OrderByDescending(e => e.Version).ToList();
        }
        
        /**
         * Връща списъка с версиите, в рамките на активната конфигурация
         * */
        public List<StoreLayoutConfiguration> BackupVersions()
        {
            // SingleOrDefault throws if several rows are flagged active; with none, an empty list
            // is returned rather than every row.
            var activeConfiguration = storeLayoutConfRepo.FindBy(e => e.Active == true).SingleOrDefault();
            if (activeConfiguration == null)
            {
                return new List<StoreLayoutConfiguration>();
            }
            // The result is every stored version of the active layout's name, the active row
            // included, in repository order.
            return storeLayoutConfRepo.FindBy(e => e.Name.Equals(activeConfiguration.Name)).ToList();
        }
        

        /**
         * Добавя нова празна конфигурация, ако няма съществуваща със същото име.
         * */
        public bool AddConfiguration(string name)
        {
            bool result;

            // Any row with the name, active or not, blocks the add, so a new name never merges
            // into an existing history.
            result = this.storeLayoutConfRepo.FindBy(e => e.Name.Equals(name)).Any();
            if (result)
            { 
                return false;
            }
            
            // The new layout starts inactive, with a default JSON template and the current local
            // time as its first version; Save runs at once, so the row is stored even if a later
            // step fails.
            this.storeLayoutConfRepo.Add(new StoreLayoutConfiguration() { Name = name, Active = false, Version = DateTime.Now,
                Configuration = "{\"empty\":{\"views\":[],\"settings\":{\"roles\":[],\"pageType\":\"NormalPage\",\"useLayout\":\"None\",\"undefined\":\"None\",\"width\":\"900px\",\"height\":\"600px\",\"usebackgroundImage\":false,\"backgroundImage\":\"\",\"backgroundImageRepeat\":\"no-repeat\",\"backgroundImageSize\":\"auto\"}},\"globalSettings\":{\"popupView\":{\"Width\":\"200\",\"Height\":\"200\",\"usebackgroundColor\":true,\"backgroundColor\":\"000000\",\"useborder\":false,\"borderColor\":\"000000\",\"borderStyle\":\"solid\",\"borderWidth\":\"0\",\"useborderRadius\":false,\"borderRadius\":\"\",\"useboxShadow\":false,\"boxShadowColor\":\"000000\",\"boxShadowHor\":\"0\",\"boxShadowVert\":\"0\",\"boxShadowBlur\":\"0\",\"usefont\":false,\"fontWeight\":\"normal\",\"fontFamily\":\"Times New Roman, Times, serif\",\"usebackgroundImage\":false,\"backgroundImage\":\"\",\"backgroundImageRepeat\":\"no-repeat\",\"backgroundImageSize\":\"auto\",\"usezIndex\":false,\"zIndex\":\"\",\"useopacity\":false,\"opacity\":\"\",\"css\":\"\",\"usebodyFont\":false,\"bodyFontColor\":\"000000\",\"bodyFontSize\":\"12\",\"bodyFontWeight\":\"normal\",\"usebuttonsFont\":false,\"buttonsFontColor\":\"000000\",\"buttonsFontSize\":\"12\",\"buttonsFontWeight\":\"normal\",\"useheadingBackgroundImage\":false,\"headingBackgroundImage\":\"\",\"headingBackgroundImageRepeat\":\"no-repeat\",\"headingBackgroundImageSize\":\"auto\",\"usebuttonsBackground\":false,\"buttonsBackground\":\"\",\"buttonsBackgroundRepeat\":\"no-repeat\",\"buttonsBackgroundSize\":\"auto\",\"dialogId\":\"PopupViewsettings\"},\"configSettings\":{\"defaultPage\":\"empty\",\"usebackgroundColor\":false,\"backgroundColor\":\"000000\",\"usebackgroundImage\":false,\"backgroundImage\":\"\",\"backgroundImageRepeat\":\"no-repeat\",\"backgroundImageSize\":\"auto\",\"showUnavailableGoods\":false,\"useUnavailablePicture\":false,\"unavailablePicture\":\"\",\"unavailableQtty\":\"0\",\"configVersions\":\"29.11.2013 13:14:01\",\"undefined\":\"Смени версията\",\"dialogId\":\"test2settings\"}}}" });
            this.storeLayoutConfRepo.Save();
            return true;
        }

        /**
         * Добавя нова конфигурация;
         * */
        public bool AddConfiguration(string name, string configuration)
        {
            // When the name is free, the template row is saved first and SaveConfiguration then
            // adds a second, newer version holding the given content, so a new name begins with
            // two versions; a taken name returns false with nothing written.
            if (this.AddConfiguration(name))
            {
                this.SaveConfiguration(name, configuration);
                return true;
            }
            return false;
        }

        /**
         * Проверява дали има конфигурация с това име;
         * */
        public bool ConfigurationExists(string name)
        {
            // Same as Any on this filter: true when at least one version of the name exists.
            if (this.storeLayoutConfRepo.FindBy(e => e.Name.Equals(name)).FirstOrDefault() != null)
            {
                return true;
            }
            return false;
        }
        
        /** 
         * Връща версията на активната конфигурация
         **/
        public DateTime GetActiveConfigurationVersion()
        {
            var activeConfiguration = this.storeLayoutConfRepo.FindBy(e => e.Active == true).SingleOrDefault();
            // DateTime.MinValue stands in for the version when no row is active.
            return activeConfiguration != null ? activeConfiguration.Version : DateTime.MinValue;
        }


         /* 
         * Променя активната конфигурация
         * */
        public void SetActiveConfiguration(string name)
        { 
            // Every row in the table loses its flag first, so the newest version of the name
            // becomes the only active row.
            this.storeLayoutConfRepo.GetAll().ToList().ForEach(e => {e.Active = false;});
            // With an unknown name, FirstOrDefault yields null and the assignment throws before
            // Save runs.
            this.storeLayoutConfRepo.FindBy(e => e.Name.Equals(name)).ToList().OrderByDescending(e => e.Version).FirstOrDefault().Active = true;
            this.storeLayoutConfRepo.Save(); 
        }


        /* 
        * Прочитам активната конфигурация;
        * */
        public string GetActiveConfiguration()
        {
            var conf = this.storeLayoutConfRepo.FindBy(e => e.Active == true).SingleOrDefault();
            if (conf == null)
            {
                // Without an active row, the first row GetAll returns is used, which need not be
                // the newest; an empty table makes First throw.
                conf = this.storeLayoutConfRepo.GetAll().First();
            }
            return conf.Configuration;
        }

        /* 
        * Взимам конфигурацията по име
        * */
        public string GetConfiguration(string name)
        {
            // Always the newest version of the name; First throws InvalidOperationException when
            // the name has no rows.
            return this.storeLayoutConfRepo.FindBy(e => e.Name.Equals(name)).OrderByDescending(e => e.Version).First().Configuration;
        }



        /* 
        * Взимам конфигурацията по версия;
        * */
        public string GetConfigurationByVersion(string version)
        {
            // Rows are loaded into memory and each Version is formatted with ToString under the
            // current culture, so the argument must match that text exactly, seconds included; the
            // first match wins and no match throws.
            return this.storeLayoutConfRepo.GetAll().ToList().Where(e => e.Version.ToString().Equals(version)).First().Configuration;
        }
        

        /* 
        * Взимам всички версии по име на конфигурацията;
        * */
        public string[] GetConfigurationVersions(string name)
        {
            // Up to 15 rows of the name are taken and then sorted newest first, and each version
            // is returned as ToString text, the form GetConfigurationByVersion compares against.
            return this.storeLayoutConfRepo.FindBy(x=>x.Name.Equals(name)).Take(15).OrderByDescending(x => x.Version).ToList().Select(x => x.Version.ToString()).ToArray() ;
        }    

        /* 
        * Взимам всички имена на конфигурации;
        * */
        public string[] GetConfigurationNames()
        {
            // One entry per layout name, however many versions it has.
            return this.storeLayoutConfRepo.GetAll().Select(conf => conf.Name).Distinct().ToArray();
        }



        /* 
        * Променям версия на конфигурацията;
        * */
        public void ChangeVersion(DateTime version)
        {
            // First throws when no row is active; only versions sharing the active row's name are
            // considered below.
            var activeConfig = this.storeLayoutConfRepo.FindBy(e => e.Active == true).First();
            var configurationsList = this.storeLayoutConfRepo.FindBy(e => e.Name.Equals(activeConfig.Name)).ToList();
            configurationsList.ForEach(e => { e.Active = false; });

            // The stored version's milliseconds are subtracted before comparing, so a version
            // given to whole seconds can match: a stored 13:14:01.250 becomes 13:14:01.000 and
            // equals an argument of 13:14:01.
            StoreLayoutConfiguration selectedVersion = configurationsList.Find(e => e.Version.AddMilliseconds(-e.Version.Millisecond).Equals(version));
            // If no version matched, Find returns null and this line throws before Save, so this
            // call does not save the cleared flags.
            selectedVersion.Active = true;

            this.storeLayoutConfRepo.Save(); 
        }

        /* 
        * Изтрива конфигурация; 
        * Кодът на връщане е булев:
        *    true     -> изтрива конфигурацията
        *    false    -> не изтрива конфигурацията, защото е активна
        * */
        public bool DeleteConfiguration(string name)
        {
            // Every version with the name is checked and removed; none is removed if any is active.
            var layoutEntities = this.storeLayoutConfRepo.FindBy(x => x.Name == name).ToList();
            if (layoutEntities.Any(x => x.Active))
            {
                return false;
            }

            foreach (StoreLayoutConfiguration layoutEntity in layoutEntities)
            {
                this.storeLayoutConfRepo.Delete(layoutEntity);
            }
            // The method's result is whatever Save reports; for an unknown name there is nothing
            // to delete, and Save is still called.
            return this.storeLayoutConfRepo.Save();
        }

        /* 
        * Запазва нова версия на активната конфигурация и я прави активна;
        * пазят се най-много 10 версии, по-старите се изтриват
        * */
        public void SaveActiveConfiguration(string configuration)
        {
            // Serializable isolation keeps the read of the active name, the flag changes, the
            // insert and the pruning in one transaction; if anything throws before Complete,
            // disposing the scope rolls it back.
            using (TransactionScope scope = new TransactionScope(
                                                    TransactionScopeOption.Required,
                                                    new TransactionOptions { IsolationLevel = System.Transactions.IsolationLevel.Serializable }))
            {
                // First throws when no row is active, so this method needs an active layout to
                // exist.
                var activeName = this.storeLayoutConfRepo.FindBy(e => e.Active == true).First().Name;
                StoreLayoutConfiguration storeLayoutConfiguration = new StoreLayoutConfiguration() { Active = true, Configuration = configuration,
                    Version = DateTime.Now, Name = activeName };

                // All rows are cleared, not just those of the active name, so the new row is the
                // only one left flagged.
                this.storeLayoutConfRepo.GetAll().ToList().ForEach(e => { e.Active = false; });
                this.storeLayoutConfRepo.Add(storeLayoutConfiguration);
                // Versions of the name are sorted newest first, and all past the tenth are
                // deleted; with twelve rows returned, the two oldest go.
                var versions = this.storeLayoutConfRepo.FindBy(e => e.Name.Equals(activeName)).ToList().OrderByDescending(e => e.Version).Skip(10);
                foreach (StoreLayoutConfiguration version in versions)
                {
                    this.storeLayoutConfRepo.Delete(version);
                }
                this.storeLayoutConfRepo.Save();
                scope.Complete();
            }
        }

        /* 
        * Запазва нова версия на конфигурацията. Ако конфигурацията е активна скрива текущата и запазва новата за активна.
        * Пазят се най-много 10 версии, по-старите се изтриват.
        * */
        public void SaveConfiguration(string name, string configuration)
        { 
            using (TransactionScope scope = new TransactionScope(
                                                    TransactionScopeOption.Required,
                                                    new TransactionOptions { IsolationLevel = System.Transactions.IsolationLevel.Serializable }))
            {
                var activeConf = this.storeLayoutConfRepo.FindBy(e => e.Active == true).FirstOrDefault();
                var activeName = activeConf != null ? activeConf.Name : null;

                bool active = false;
                // Only when the saved name is the live layout does the new row take over the flag
                // from the current active row; saving any other name adds an inactive version and
                // leaves the active row alone.
                if (name == activeName)
                {
                    active = true;
                    activeConf.Active = false;
                }

                StoreLayoutConfiguration storeLayoutConfiguration = new StoreLayoutConfiguration() { Active = active, Configuration = configuration,
                    Version = DateTime.Now, Name = name };

                this.storeLayoutConfRepo.Add(storeLayoutConfiguration);
                // Same pruning as in SaveActiveConfiguration: only the ten newest versions of this
                // name survive.
                var versions = this.storeLayoutConfRepo.FindBy(e => e.Name.Equals(name)).ToList().OrderByDescending(e => e.Version).Skip(10);
                foreach (StoreLayoutConfiguration version in versions)
                {
                    this.storeLayoutConfRepo.Delete(version);
                }
                this.storeLayoutConfRepo.Save();
                scope.Complete();
            }
        }



        /* 
        * Копира последната версия на конфигурация с име name под име copyName
        * */
        public bool CopyConfiguration(string name, string copyName)
        {
            // A target name already in use returns false without copying.
            if (this.storeLayoutConfRepo.FindBy(e => e.Name.Equals(copyName)).Any())
            { 
                return false;
            }

            // Only the newest version of the source is copied; First throws when the source name
            // has no rows.
            string configuration = this.storeLayoutConfRepo.FindBy(e => e.Name.Equals(name)).OrderByDescending(e => e.Version).First().Configuration;
            // The copy starts inactive, with a history of one version dated now.
            StoreLayoutConfiguration storeLayoutConfiguration = new StoreLayoutConfiguration() { Name = copyName, Configuration = configuration, Version = DateTime.Now, Active = false };
            this.storeLayoutConfRepo.Add(storeLayoutConfiguration);
            this.storeLayoutConfRepo.Save();
            return true;
        }
    }
}
