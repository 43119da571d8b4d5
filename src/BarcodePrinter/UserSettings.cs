/*
 * Holds the application's settings as properties and persists them to a Settings.xml file beside
 * the executable, with one XML section per SettingType. Each property's SettingAttribute picks its
 * section, and Load and Save find properties by reflection, so adding a property with that
 * attribute is enough to store it. The constructor sets defaults, collects the file's sections
 * into a shared list, then calls Load, which reads each value and writes any missing one back as
 * the current default. Save writes chosen properties of Instance into those sections, creating any
 * missing section, and rewrites the whole file. The document and section list are static and
 * shared by every instance.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using BarcodePrinter.Enums;
using BarcodePrinter.Helpers;

namespace BarcodePrinter
{
    /// <summary>
    /// The constructor is public, so instances other than Instance can be made; each one resets the
    /// static section list and reloads the file, replacing the state that Save relies on.
    /// </summary>
    public class UserSettings
    {
        #region Singleton Class
        private static UserSettings _instance;

        /// <summary>
        /// Created lazily on first read, with no locking; the setter lets code swap in another
        /// instance, and Save then reads its values from that one.
        /// </summary>
        public static UserSettings Instance
        {
            get
            {
                if (_instance == null)
                    _instance = new UserSettings();

                return _instance;
            }
            set
            {
                _instance = value;
            }
        }

        #endregion Singleton Class

        #region Settings Variable
        #region Application Variable
        /// <summary>
        /// Application settings are hidden from the property grid by Browsable(false), yet they are
        /// still loaded and saved, since Load and Save pick properties by reflection and ignore
        /// browsability.
        /// </summary>
        [SettingAttribute(SettingType.ApplicaionSettings), Browsable(false)]
        public string Server { get; private set; }

        [SettingAttribute(SettingType.ApplicaionSettings), Browsable(false)]
        public string Database { get; private set; }

        [SettingAttribute(SettingType.ApplicaionSettings), Browsable(false)]
        public string Username { get; private set; }

        /// <summary>
        /// Encrypted marks a value held decrypted in memory and stored encrypted in the file; only
        /// the string branches of Load and Save check for it.
        /// </summary>
        [SettingAttribute(SettingType.ApplicaionSettings), Encrypted, Browsable(false)]
        public string Password { get; private set; }

        [SettingAttribute(SettingType.ApplicaionSettings), Browsable(false)]
        public int BranchID { get; private set; }

        /// <summary>
        /// GetProperties returns public static properties too, so these are loaded and saved like
        /// the instance ones; GetValue and SetValue ignore the instance argument for them.
        /// </summary>
        [SettingAttribute(SettingType.ApplicaionSettings), Browsable(false)]
        public static bool UseWebApi { get; set; }

        [SettingAttribute(SettingType.ApplicaionSettings), Browsable(false)]
        public static string UpdaterURL { get; set; }

        [SettingAttribute(SettingType.ApplicaionSettings), Browsable(false)]
        public static long UpdaterClientID { get; set; }

        [SettingAttribute(SettingType.ApplicaionSettings), Browsable(false)]
        public static string UpdaterClientSecret { get; set; }


        #endregion
        #region Barcode Variable

        /// <summary>
        /// Editor and converter attributes only shape how the property grid edits a value; where
        /// and how it is stored depends solely on the SettingAttribute section and the property's
        /// type.
        /// </summary>
        [SettingAttribute(SettingType.BarcodeSettings), Category("Barcode"), DisplayName("Barcode Format"), Editor(typeof(FileSelectorTypeEditor), typeof(UITypeEditor))]
        public string Format { get; set; }

        [SettingAttribute(SettingType.BarcodeSettings), Category("Barcode"), DisplayName("Barcode Type"), TypeConverter(typeof(EnumerationConverter))]
        public BarcodeTypes BarcodeType { get; set; }

        #endregion Barcode Variable

        #region Printer variable
        /// <summary>
        /// The 1-3 range appears only in the display name; nothing here clamps the value.
        /// </summary>
        [SettingAttribute(SettingType.PrinterSettings), Category("Printer"), DisplayName("Number Per Row (1-3)"), Editor(typeof(NumericEditor), typeof(UITypeEditor))]
        public int NumberPerRow { get; set; }

        [SettingAttribute(SettingType.PrinterSettings), Category("Printer"), DisplayName("Left Margin")]
        public int LeftMargin { get; set; }

        [SettingAttribute(SettingType.PrinterSettings), Category("Printer"), DisplayName("Top Margin")]
        public int TopMargin { get; set; }

        [SettingAttribute(SettingType.PrinterSettings), Category("Printer"), DisplayName("Print Speed (1-14)")]
        public int PrintSpeed { get; set; }

        /// <summary>
        /// Kept as text so it passes unchanged through the string branch and is appended as-is to
        /// the printer's ~SD command, keeping a leading zero such as "05".
        /// </summary>
        [SettingAttribute(SettingType.PrinterSettings), Category("Printer"), DisplayName("Print Darkness (00-30)")]
        public string PrintDarkness { get; set; }

        [SettingAttribute(SettingType.PrinterSettings), Category("Printer"), DisplayName("Mid Space")]
        public int MidSpace { get; set; }
        #endregion Printer Variable

        #region General variable

        /// <summary>
        /// Grouped under General in the grid but stored in the Printer section, because the file
        /// section comes from SettingAttribute, not from Category.
        /// </summary>
        [SettingAttribute(SettingType.PrinterSettings), Category("General"), DisplayName("Product Display Price Type"), TypeConverter(typeof(EnumerationConverter))]
        public PriceType PrintedPriceType { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Product Display Name"), TypeConverter(typeof(EnumerationConverter))]
        public ProductDispayName ProductDisplayName { get; set; }

        [SettingAttribute(SettingType.OtherInfoSettings), Category("Other Info"), DisplayName("Product Display Date"), TypeConverter(typeof(EnumerationConverter))]
        public ProductDisplayDate ProductDisplayDate { get; set; }

        [SettingAttribute(SettingType.OtherInfoSettings), Category("Other Info"), DisplayName("Show Department Code")]
        public bool DisplayDepartmentCode { get; set; }

        [SettingAttribute(SettingType.OtherInfoSettings), Category("Other Info"), DisplayName("Show Supplier Code")]
        public bool DisplaySupplierCode { get; set; }

        [SettingAttribute(SettingType.OtherInfoSettings), Category("Other Info"), DisplayName("Show Other Info Price")]
        public bool DisplayOtherInfoPrice { get; set; }

        [SettingAttribute(SettingType.OtherInfoSettings), Category("Other Info"), DisplayName("Show Other Info WholeSale Price")]
        public bool DisplayOtherInfoWholeSalePrice{ get; set; }

        [SettingAttribute(SettingType.OtherInfoSettings), Category("Other Info"), DisplayName("Show Other Info")]
        public bool DisplayOtherInfo { get; set; }

        /// <summary>
        /// Shown in the Other Info group, yet stored in the General section of the file.
        /// </summary>
        [SettingAttribute(SettingType.GeneralSettings), Category("Other Info"), DisplayName("Show Branch Prefix")]
        public bool DisplayBranchPrefix { get; set; }

        [SettingAttribute(SettingType.OtherInfoSettings), Category("Other Info"), DisplayName("Price Code Type"), TypeConverter(typeof(EnumerationConverter))]
        public PriceType OtherInfoPriceType { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Product Barcode Data"), TypeConverter(typeof(EnumerationConverter))]
        public BarcodeDataType BarcodeDataType { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Initial Search By"), TypeConverter(typeof(EnumerationConverter))]
        public InitialSearchBy InitialSearchBy { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Wholesale x Qty")]
        public bool WholeSalePriceXQuantity { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Wholesale Price Label")]
        public bool WholeSalePriceMemo { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Editable Price")]
        public bool EditablePrice { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Price Currency")]
        public string PriceCurrency { get; set; }

        /// <summary>
        /// Stored as a single integer like every enum, so whatever combination the editor produces
        /// round-trips as one number.
        /// </summary>
        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Product Search Columns"), Editor(typeof(FlagEnumUIEditor), typeof(UITypeEditor)), TypeConverter(typeof(EnumerationConverter))]
        public ProductSearchColumns ProductSearchColumns { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Text Multiline")]
        public bool TextMultiline { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("DisplayWholeSalePrice")]
        public bool DisplayWholeSalePrice { get; set; }

        [SettingAttribute(SettingType.GeneralSettings), Category("General"), DisplayName("Disable Branch Selection")]
        public bool LockBranchSelection { get; set; }
        #endregion General Variable
        #endregion Settings Variable
        
        #region Settings Type
        /// <summary>
        /// Each member's Description is the XML element name of its section, so ApplicaionSettings
        /// maps to &lt;Application&gt;; the constructor collects sections in this declaration
        /// order.
        /// </summary>
        public enum SettingType
        {
            [Description("Application")]
            ApplicaionSettings,
            [Description("Printer")]
            PrinterSettings,
            [Description("General")]
            GeneralSettings,
            [Description("OtherInfo")]
            OtherInfoSettings,
            [Description("Barcode")]
            BarcodeSettings
        }
        #endregion Settings Type

        #region For Xml File
        /// <summary>
        /// _xmlFileName is a const, fixed at compile time, so using it here before its declaration
        /// still yields the full path.
        /// </summary>
        private static string _xmlFilePath = AppDomain.CurrentDomain.BaseDirectory + _xmlFileName;
        private static XDocument _xmlDoc;
        /// <summary>
        /// Holds one entry per SettingType in enum order, null where the file lacks that section;
        /// Save appends any section it creates.
        /// </summary>
        private static List<XElement> _elements;
        private const string _xmlFileName = "\\Settings.xml";
        #endregion For Xml File
        #region Flags
        /// <summary>
        /// True only when the file loaded and every property was read without an exception.
        /// </summary>
        private bool _isFromFile;
        #endregion Flags

        #region Attributes
        /// <summary>
        /// Associates a setting property with its settings section.
        /// </summary>
        [AttributeUsage(AttributeTargets.Property)]
        public class SettingAttribute : Attribute
        {
            public SettingType Type { get; set; }

            public SettingAttribute(SettingType type)
            {
                Type = type;
            }
        }

        /// <summary>
        /// Marks a setting that is stored encrypted.
        /// </summary>
        [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
        public class EncryptedAttribute : Attribute
        {
        }

        #endregion Attributes

        #region Initialize
        /// <summary>
        /// Initializes the default value.
        /// </summary>
        private void initializeDefaultValue()
        {
            #region Application
            // Whatever is set here becomes the file's content for any element missing from it,
            // because Load passes each current value as the fallback to write.
            Server = "localhost";
            Database = "welrinex";
            Username = "root";
            Password = "YOUR_DB_PASSWORD";
            BranchID = 10;
            UpdaterURL = "apps.updater.example";
            UpdaterClientID = 0;
            UpdaterClientSecret = "YOUR_CLIENT_SECRET"; 
            #endregion
            #region General

            PrintedPriceType = PriceType.SellingPrice;
            ProductDisplayName = ProductDispayName.ProductName;
            ProductDisplayDate = ProductDisplayDate.CurrentDate;
            DisplayDepartmentCode = true;
            DisplaySupplierCode = true;
            OtherInfoPriceType = PriceType.PurchasePrice;
            BarcodeDataType = BarcodeDataType.SystemBarcode;
            DisplayOtherInfoPrice = true;
            DisplayOtherInfoWholeSalePrice = false;
            DisplayOtherInfo = true;
            InitialSearchBy = InitialSearchBy.All;
            DisplayBranchPrefix = false;
            WholeSalePriceXQuantity = true;
            WholeSalePriceMemo = true;
            EditablePrice = false;
            PriceCurrency = "P";
            TextMultiline = false;
            #endregion General
            #region Barcode
            Format = "Default30x20";
            BarcodeType = BarcodeTypes.CODE128C;
            #endregion Barcode
            #region Printer
            NumberPerRow = 3;
            // Negative values are allowed; ZPLBuilder sends this one as ^LS-60.
            LeftMargin = -60;
            TopMargin = 0;
            PrintSpeed = 1;
            PrintDarkness = "10"; // 00-30
            MidSpace = 4;
            ProductSearchColumns = ProductSearchColumns.All;
            DisplayWholeSalePrice = false;
            #endregion Printer

        }

        public UserSettings()
        {
            // Resetting the static list means a second construction discards the sections found by
            // an earlier one.
            _elements = new List<XElement>();
            initializeDefaultValue();
            try
            {
                // Any exception from reading the file, finding the <Setting> root or running Load
                // is caught below, leaving properties not yet read at their defaults.
                _xmlDoc = XDocument.Load(_xmlFilePath);
                var elements = _xmlDoc.Element("Setting");
                foreach (SettingType type in Enum.GetValues(typeof(SettingType)))
                {
                    // Element returns null for a missing section, and that null is still added, so
                    // list positions follow the enum order.
                    _elements.Add(elements.Element(GetEnumDescription(type)));
                }
                // Load must run after the defaults are set, since each current value is the
                // fallback written for missing elements.
                this.Load();
                _isFromFile = true;
            }
            catch (Exception)
            {
                // Properties read before the exception keep their file values; GetIsFromFile then
                // reports false.
                _isFromFile = false;
            }
        }
        #endregion Initialization

        /// <summary>
        /// Loads this instance.
        /// </summary>
        public void Load()
        {
            var convertedValue = "";
            bool result;
            decimal tmpValue = 0;
            // Static and instance properties are both visited; Instance is skipped by its type,
            // and every other property must carry exactly one SettingAttribute or Single throws.
            foreach (var property in typeof(UserSettings).GetProperties())
            {
                if (property.PropertyType != typeof(UserSettings))
                {
                    var objAttribute =
                        property.GetCustomAttributes(typeof(SettingAttribute), true)
                            .Cast<SettingAttribute>()
                            .Single();
                    string application = GetEnumDescription(objAttribute.Type);
                    // The current value, either a default or an earlier load, is what gets written
                    // to the file if the element is missing.
                    var savedValue = property.GetValue(this, null);
                    var propertyType = property.PropertyType;

                    if (propertyType == typeof(string))
                    {
                        // The default is encrypted before the lookup so a missing element is
                        // written in encrypted form, and whatever comes back, file value or that
                        // default, is decrypted after it.
                        var isEncrypted = property.GetCustomAttributes(true).Count(x => x.GetType() == typeof(EncryptedAttribute)) != 0;

                        convertedValue = savedValue == null ? "" : savedValue.ToString();
                        
                        if (isEncrypted)
                            convertedValue = EncryptionHelper.Encrypt(convertedValue);

                        convertedValue = getApplicationElement(property.Name, convertedValue, application);

                        if (isEncrypted)
                            convertedValue = EncryptionHelper.Decrypt(convertedValue);

                        property.SetValue(this, convertedValue, null);
                    }
                    else if (propertyType == typeof(bool))
                    {
                        result = false;
                        // Normalises the in-memory bool to the file's 1/0 form; only an exact "1"
                        // in the file reads as true, so a stored "true" loads as false.
                        if (savedValue.ToString() == "1" || savedValue.ToString() == "true" || savedValue.Equals(true))
                        {
                            convertedValue = "1";
                        }
                        else
                        {
                            convertedValue = "0";
                        }
                        result = (getApplicationElement(property.Name, convertedValue, application)) == "1";
                        property.SetValue(this, result, null);
                    }
                    //convert enum
                    else if (propertyType.IsEnum)
                    {
                        // Enums are stored as their integer value; text that fails to parse leaves
                        // tmpValue at 0 and so selects member 0, and "2.7" truncates to 2.
                        convertedValue = ((int)savedValue).ToString();
                        decimal.TryParse(getApplicationElement(property.Name, convertedValue, application), out tmpValue);
                        property.SetValue(this, (int)tmpValue, null);
                    }
                    //convert list to array
                    else if (propertyType.IsArray)
                    {
                        // Arrays are stored as comma-joined element text, so {3,5} becomes "3,5";
                        // an empty file value gives an empty array, and each piece is converted to
                        // the element type with Convert.ChangeType.
                        convertedValue = "";
                        var underlyingType = propertyType.GetElementType();
                        foreach (var n in ((IEnumerable)savedValue))
                        {
                            convertedValue = (convertedValue + "," + n);
                        }
                        if (convertedValue.Length != 0) { convertedValue = convertedValue.Substring(1); }
                        var valueFromFile = getApplicationElement(property.Name, convertedValue, application);
                        object[] assignValue = new object[0];
                        if (valueFromFile.Length != 0) { assignValue = valueFromFile.Split(',').Select(n => Convert.ChangeType(n, underlyingType)).ToArray(); }
                        // A typed array is built because the object[] from Select cannot be
                        // assigned to a property of a specific array type.
                        var newArray = Array.CreateInstance(underlyingType, assignValue.Length);
                        Array.Copy(assignValue, newArray, assignValue.Length);
                        property.SetValue(this, newArray, null);
                    }
                    //all other type
                    else
                    {
                        // Numbers pass through decimal: the file text is parsed once, then cast or
                        // converted to the property's type, so int and long truncate "12.9" to 12
                        // and unparseable text gives 0.
                        convertedValue = savedValue == null ? "0" : savedValue.ToString();
                        decimal.TryParse(getApplicationElement(property.Name, convertedValue, application), out tmpValue);

                        if (propertyType == typeof(decimal))
                        {
                            property.SetValue(this, tmpValue, null);
                        }
                        else if (propertyType == typeof(int))
                        {
                            property.SetValue(this, (int)tmpValue, null);
                        }
                        else if (propertyType == typeof(double))
                        {
                            property.SetValue(this, Convert.ToDouble(tmpValue), null);
                        }
                        else if (propertyType == typeof(long))
                        {
                            property.SetValue(this, (Int64)tmpValue, null);
                        }
                        else if (propertyType == typeof(float))
                        {
                            property.SetValue(this, Convert.ToSingle(tmpValue), null);
                        }
                        else
                        {
                            // A property of any other type stops Load, and the constructor's catch
                            // then marks the settings as not from file.
                            throw new Exception();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Save this instance.
        /// </summary>
        /// 
        public void Save(List<string> settingsToSave)
        {
            // An empty list saves every setting; otherwise only properties whose names appear in
            // it are written.
            foreach (var property in typeof(UserSettings).GetProperties().Where(x=> x.PropertyType != typeof(UserSettings) && (settingsToSave.Count==0 || settingsToSave.Contains(x.Name))))
            {
                string section = GetEnumDescription(
                            _sourceEnum: property.GetCustomAttributes(typeof(SettingAttribute), true).Cast<SettingAttribute>().Single().Type);
                var element = _elements.FirstOrDefault(x => x != null && x.Name == section);
                // A file or section that was missing at startup is created here.
                if (element == null)
                {
                    // _xmlDoc is null only when no document was ever loaded; the new one gets the
                    // <Setting> root the constructor looks for.
                    if (_xmlDoc == null)
                        _xmlDoc = new XDocument(new XElement("Setting"));
                    element = new XElement(section);
                    _xmlDoc.Root.Add(element);
                    _elements.Add(element);
                }
                
                // Formats mirror Load: bools as 1/0, encrypted strings encrypted, arrays
                // comma-joined and enums as integers, so saved values reload the same way.
                if (property.PropertyType == typeof(bool))
                {
                    // Values come from Instance rather than this, so saving through another
                    // instance writes the singleton's values.
                    element.SetElementValue(property.Name, (bool)property.GetValue(Instance, null) ? "1" : "0");
                }
                else if (property.PropertyType == typeof(string))
                {
                    string value = (string)property.GetValue(Instance, null);
                    if (property.GetCustomAttributes(true).Count(x => x.GetType() == typeof(EncryptedAttribute)) != 0)
                        value = EncryptionHelper.Encrypt(value);
                    element.SetElementValue(property.Name, value);
                }
                else if (property.PropertyType.IsArray)
                {
                    var value = (IEnumerable)property.GetValue(Instance, null);
                    element.SetElementValue(property.Name, string.Join(",", value.Cast<object>().Select(x => x.ToString()).ToArray()));
                }
                else if (property.PropertyType.IsEnum)
                {
                    element.SetElementValue(property.Name, (int)property.GetValue(Instance, null));
                }
                else
                {
                    // Written with ToString and read back by Load with decimal.TryParse, both
                    // under the current culture.
                    element.SetElementValue(property.Name, property.GetValue(Instance, null).ToString());
                }
            }
            // The whole document is written, including elements Load added for settings that were
            // missing.
            _xmlDoc.Save(_xmlFilePath);
        }

        /// <summary>
        /// Get the Enum description
        /// </summary>
        /// <param name="_sourceEnum"></param>
        /// <returns></returns>
        public string GetEnumDescription(Enum _sourceEnum)
        {
            // Finds the enum member by name, takes the first one with a DescriptionAttribute and
            // returns its text, so SettingType.PrinterSettings gives "Printer"; a member without
            // that attribute makes First throw.
            return _sourceEnum.GetType().GetMember(_sourceEnum.ToString()).Where(type =>
                               type.GetCustomAttributes(typeof(DescriptionAttribute), false).Count() != 0).First()
                               .GetCustomAttributes(typeof(DescriptionAttribute), true).Cast<DescriptionAttribute>().Single().Description;
        }

        #region GetApplicationElement
        /// <summary>
        /// Looks up the named child in the first section whose name matches and returns its value
        /// trimmed. A missing child is created with defaultValue and the file saved at once, so a
        /// first run fills Settings.xml one element at a time. When no section matches, "" is
        /// returned and nothing is written.
        /// </summary>
        private string getApplicationElement(string name, string defaultValue, string elementName)
        {
            foreach (XElement element in _elements)
            {
                if (element.Name == elementName)
                {
                    if (element.Element(name) != null)
                    {
                        return element.Element(name).Value.Trim();
                    }
                    else {
                        element.SetElementValue(name, defaultValue);
                        _xmlDoc.Save(_xmlFilePath);
                        return defaultValue;
                    }
                }
            }
            // Load's branches turn this "" into an empty string, false, or 0 from a failed parse.
            return "";
        }

        /// <summary>
        /// Lets callers tell whether the values came from the file or only from the defaults.
        /// </summary>
        public bool GetIsFromFile()
        {
            return _isFromFile;
        }

        #endregion GetApplicationElement
    }
}
