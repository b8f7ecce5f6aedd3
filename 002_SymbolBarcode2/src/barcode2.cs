/*
 * Declares the public surface of a barcode scanning API: a Barcode2 entry object with
 * configuration, version, remote scanner and device info properties, scan and status events, and
 * Enable, Disable and Dispose calls, plus a Device descriptor and a RemoteScanner whose
 * RemoteScannerConfig exposes one attribute object per remote scanner setting. Every constructor,
 * method body and event accessor shown is empty, so no call changes any state and no data passes
 * between these types at run time. No constructor or initializer here assigns a get-only
 * auto-property, so each one reads as its type's default: null for objects, strings and arrays,
 * false for bool, zero for numbers. Setters have empty bodies, so assigned values are dropped. No
 * call order is required, because no call has an effect.
 */
using System;
using System.Text;
using System.Reflection;

using Microsoft.WindowsCE.Forms;

namespace Symbol.Barcode2
{
    #region Version and Remote Scanner

    /// <summary>
    /// Module version information
    ///</summary>
    public class Version
    {
        /// <summary>
        /// Each Version getter returns a new empty-string literal on every read, never null, so
        /// callers can use Length or concatenation without a null check. Reading PDD gives "", and
        /// so do MDD, Hardware, Decoder, CAPI, Assembly and DecoderBuild, so comparing any two of
        /// them always gives equal.
        /// </summary>
        public string PDD
        {
            get
            {
                return "";
            }
        }
        public string MDD
        {
            get
            {
                return "";
            }
        }
        public string Hardware
        {
            get
            {
                return "";
            }
        }
        public string Decoder
        {
            get
            {
                return "";
            }
        }
        public string CAPI
        {
            get
            {
                return "";
            }
        }
        public string Assembly
        {
            get
            {
                return "";
            }
        }
        public string DecoderBuild
        {
            get
            {
                return "";
            }
        }

        /// <summary>
        /// Stores nothing. Every Version property is a computed getter with a constant result, so
        /// the object has no fields to set up, and two instances are indistinguishable apart from
        /// their reference.
        /// </summary>
        public Version()
        {
        }
    }

    /// <summary>
    /// Groups a configuration object and a feedback call for a remote scanner. Barcode2 exposes one
    /// through its RemoteScanner property, but that property is never assigned, so instances exist
    /// only when callers construct them directly.
    /// </summary>
    public class RemoteScanner
    {      public RemoteScannerConfig Config
        {
            // Get-only auto-property with no assignment anywhere here, so Config is always null.
            // Any chained read such as Config.ModelNumber therefore throws NullReferenceException
            // before the attribute object is reached.
            get;
        }
        #region Methods
        /// <summary>
        /// Returns immediately without reading Config or any RemoteFeedbackConfig value. The
        /// feedback settings' setters also discard their values, so there is nothing for this call
        /// to act on.
        /// </summary>
        public void DoRemoteFeedback()
        {
        }
    
        #endregion Methods

        #region Constructors

        /// <summary>
        /// Leaves Config unassigned; because it is get-only, no later code outside this constructor
        /// can give it a value.
        /// </summary>
        public RemoteScanner()
        {
        }
        #endregion Constructors

        /// <summary>
        /// Holds one strongly typed attribute object per remote scanner setting, each derived from
        /// RSMAttrib. All properties are get-only and unassigned, so every one reads as null. A
        /// caller must null-check each attribute before touching CurrentValue or the defaults, or a
        /// NullReferenceException follows.
        /// </summary>
        public class RemoteScannerConfig
        {
            public RemoteFeedbackConfig RemoteFeedback
            {
                get;
            }
            /// <summary>
            /// The supported-attribute list is a null array, not an empty one: foreach over it or
            /// reading Length throws, so test for null before enumerating.
            /// </summary>
            public RSMAttrib[] SupportedAttribs
            {
                get;
            }
            public ModelNumberClass ModelNumber
            {
                get;
            }
            public SerialNumberClass SerialNumber
            {
                get;
            }
            public DateofManufactureClass DateofManufacture
            {
                get;
            }
            public DateofServiceClass DateofService
            {
                get;
            }
            public BluetoothAddressClass BluetoothAddress
            {
                get;
            }
            public BluetoothAuthenticationClass BluetoothAuthentication
            {
                get;
            }
            public BluetoothEncryptionClass BluetoothEncryption
            {
                get;
            }
            public BluetoothPINCodeClass BluetoothPINCode
            {
                get;
            }
            public ReconnectAttemptsClass ReconnectAttempts
            {
                get;
            }
            public BeeponReconnectAttemptClass BeeponReconnectAttempt
            {
                get;
            }
            public HIDAutoReconnectClass HIDAutoReconnect
            {
                get;
            }
            public BluetoothFriendlyNameClass BluetoothFriendlyName
            {
                get;
            }
            public PINCodeTypeClass PINCodeType
            {
                get;
            }
            public BluetoothInquiryModeClass BluetoothInquiryMode
            {
                get;
            }
            public MemsEnableClass MemsEnable
            {
                get;
            }
            public ProximityEnableClass ProximityEnable
            {
                get;
            }
            public ProximityDistanceClass ProximityDistance
            {
                get;
            }
            public PagingEnableClass PagingEnable
            {
                get;
            }
            public PagingBeepSequenceClass PagingBeepSequence
            {
                get;
            }
            public LowBatteryIndicationEnableClass LowBatteryIndicationEnable
            {
                get;
            }
            public ScantriggerWakeupEnableClass ScantriggerWakeupEnable
            {
                get;
            }
            public BluetoothAutoReconnectClass BluetoothAutoReconnect
            {
                get;
            }
            public LowBatteryIndicationCycleClass LowBatteryIndicationCycle
            {
                get;
            }
            public PreferredWirelessHostClass PreferredWirelessHost
            {
                get;
            }
            public PagingActivateClass PagingActivate
            {
                get;
            }
            public FirmwareVersionClass FirmwareVersion
            {
                get;
            }
            public DeviceClassClass DeviceClass
            {
                get;
            }
            public BatteryStatusClass BatteryStatus
            {
                get;
            }
            public BatteryCapacityClass BatteryCapacity
            {
                get;
            }
            public BatteryIDClass BatteryID
            {
                get;
            }
            public HardwareVersionClass HardwareVersion
            {
                get;
            }
            public ScanlineWidthClass ScanlineWidth
            {
                get;
            }
            public BluetoothDisconnectClass BluetoothDisconnect
            {
                get;
            }
            public BluetoothUnPairClass BluetoothUnPair
            {
                get;
            }
            public GoodScansDelayClass GoodScansDelay
            {
                get;
            }
            public ProximityContinuousEnableClass ProximityContinuousEnable
            {
                get;
            }
            public ExclusiveCode128EnableClass ExclusiveCode128Enable
            {
                get;
            }
            public DisableGoodDecodeLEDBeepClass DisableGoodDecodeLEDBeep
            {
                get;
            }
            public ForcePairingSaveClass ForcePairingSave
            {
                get;
            }
            /// <summary>
            /// Base of every attribute class below, carrying a support flag plus a number and a
            /// type descriptor. All three are get-only and unassigned, so IsSupported is always
            /// false and AttribNumber and AttribType hold their types' default values. Code that
            /// skips unsupported attributes will therefore skip every one.
            /// </summary>
            public class RSMAttrib
            {
                #region Properties
                public bool IsSupported
                {
                    get;
                }
                public ATTRIB_NUMBER AttribNumber
                {
                    get;
                }
                public ATTRIB_TYPE AttribType
                {
                    get;
                }
                #endregion Properties
            }

            /// <summary>
            /// Read-only string attribute: CurrentValue, FactoryDefaultValue and CustomDefaultValue
            /// all have getters only and no assignment, so each returns null. The serial number,
            /// manufacture date and service date classes that follow share this exact shape.
            /// </summary>
            public class ModelNumberClass : RSMAttrib
            {
                public string CurrentValue
                {
                    get;
                }
                public string FactoryDefaultValue
                {
                    get;
                }
                public string CustomDefaultValue
                {
                    get;
                }
            }
            public class SerialNumberClass : RSMAttrib
            {
                public string CurrentValue
                {
                    get;
                }
                public string FactoryDefaultValue
                {
                    get;
                }
                public string CustomDefaultValue
                {
                    get;
                }
            }
            public class DateofManufactureClass : RSMAttrib
            {
                public string CurrentValue
                {
                    get;
                }
                public string FactoryDefaultValue
                {
                    get;
                }
                public string CustomDefaultValue
                {
                    get;
                }
            }
            public class DateofServiceClass : RSMAttrib
            {
                public string CurrentValue
                {
                    get;
                }
                public string FactoryDefaultValue
                {
                    get;
                }
                public string CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Adds byte-array forms of the three values and a sub-type beside the string forms.
            /// None is assigned, so the strings and arrays are null and AttribSubType holds the
            /// default of its type; the string and raw forms cannot disagree because neither holds
            /// data.
            /// </summary>
            public class BluetoothAddressClass : RSMAttrib
            {
                public string CurrentValue
                {
                    get;
                }
                public string FactoryDefaultValue
                {
                    get;
                }
                public string CustomDefaultValue
                {
                    get;
                }
                public byte[] RawCurrentValue
                {
                    get;
                }
                public byte[] RawFactoryDefaultValue
                {
                    get;
                }
                public byte[] RawCustomDefaultValue
                {
                    get;
                }
                public ATTRIB_TYPE AttribSubType
                {
                    get;
                }
            }
            /// <summary>
            /// Writable boolean attribute: CurrentValue has a setter but no getter, so reading it
            /// does not compile, and the empty setter discards the value. The two defaults are
            /// get-only and read false. Most bool classes below, such as encryption, inquiry mode
            /// and proximity enable, repeat this shape.
            /// </summary>
            public class BluetoothAuthenticationClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class BluetoothEncryptionClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// String write-only CurrentValue: a null or empty string is accepted as silently as
            /// any other, since the setter body never inspects the value.
            /// </summary>
            public class BluetoothPINCodeClass : RSMAttrib
            {
                public string CurrentValue
                {
                    set
                    {
                    }
                }
                public string FactoryDefaultValue
                {
                    get;
                }
                public string CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Same write-only shape with int values; both defaults read 0, and negative or
            /// out-of-range counts pass the empty setter without any check or exception.
            /// </summary>
            public class ReconnectAttemptsClass : RSMAttrib
            {
                public int CurrentValue
                {
                    set
                    {
                    }
                }
                public int FactoryDefaultValue
                {
                    get;
                }
                public int CustomDefaultValue
                {
                    get;
                }
            }
            public class BeeponReconnectAttemptClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Byte-valued writable attribute. Byte limits values to 0 through 255 at compile time,
            /// so an int literal above 255 needs an explicit cast, which wraps; the setter itself
            /// validates nothing.
            /// </summary>
            public class HIDAutoReconnectClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            public class BluetoothFriendlyNameClass : RSMAttrib
            {
                public string CurrentValue
                {
                    set
                    {
                    }
                }
                public string FactoryDefaultValue
                {
                    get;
                }
                public string CustomDefaultValue
                {
                    get;
                }
            }
            public class PINCodeTypeClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class BluetoothInquiryModeClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class MemsEnableClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class ProximityEnableClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Writable byte attribute; the extra blank line inside FactoryDefaultValue does not
            /// change it, and both defaults read 0.
            /// </summary>
            public class ProximityDistanceClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
                public Byte FactoryDefaultValue
                {
                    get;

                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            public class PagingEnableClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class PagingBeepSequenceClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            public class LowBatteryIndicationEnableClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class ScantriggerWakeupEnableClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class BluetoothAutoReconnectClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            public class LowBatteryIndicationCycleClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            public class PreferredWirelessHostClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Has only a write-only CurrentValue and no factory or custom default, unlike the
            /// attributes around it. Assigning it has no effect since the setter is empty.
            /// </summary>
            public class PagingActivateClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
            }
            /// <summary>
            /// Read-only string attribute: CurrentValue has a getter here instead of a setter, so
            /// callers can read it but not assign it, and it always returns null. DeviceClassClass
            /// follows with the same shape.
            /// </summary>
            public class FirmwareVersionClass : RSMAttrib
            {
                public string CurrentValue
                {
                    get;
                }
                public string FactoryDefaultValue
                {
                    get;
                }
                public string CustomDefaultValue
                {
                    get;
                }
            }
            public class DeviceClassClass : RSMAttrib
            {
                public string CurrentValue
                {
                    get;
                }
                public string FactoryDefaultValue
                {
                    get;
                }
                public string CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Read-only byte attribute; all three values read 0. Battery ID and hardware version
            /// below share this shape.
            /// </summary>
            public class BatteryStatusClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    get;
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Read-only int attribute whose three values are get-only and read 0.
            /// </summary>
            public class BatteryCapacityClass : RSMAttrib
            {
                public int CurrentValue
                {
                    get;
                }
                public int FactoryDefaultValue
                {
                    get;
                }
                public int CustomDefaultValue
                {
                    get;
                }
            }
            public class BatteryIDClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    get;
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            public class HardwareVersionClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    get;
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Returns to the writable shape: CurrentValue is write-only with an empty setter, and
            /// both defaults are read-only and read 0.
            /// </summary>
            public class ScanlineWidthClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Write-only byte value with no defaults, like PagingActivateClass;
            /// BluetoothUnPairClass below is identical.
            /// </summary>
            public class BluetoothDisconnectClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
            }
            public class BluetoothUnPairClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
            }
            /// <summary>
            /// Writable byte attribute; both defaults read 0 because no code assigns them.
            /// </summary>
            public class GoodScansDelayClass : RSMAttrib
            {
                public Byte CurrentValue
                {
                    set
                    {
                    }
                }
                public Byte FactoryDefaultValue
                {
                    get;
                }
                public Byte CustomDefaultValue
                {
                    get;
                }
            }
            /// <summary>
            /// Writable boolean attribute; the remaining classes in this config (exclusive Code
            /// 128, good-decode LED and beep, forced pairing save) use the same write-only
            /// CurrentValue and false defaults.
            /// </summary>
            public class ProximityContinuousEnableClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class ExclusiveCode128EnableClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class DisableGoodDecodeLEDBeepClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
            public class ForcePairingSaveClass : RSMAttrib
            {
                public bool CurrentValue
                {
                    set
                    {
                    }
                }
                public bool FactoryDefaultValue
                {
                    get;
                }
                public bool CustomDefaultValue
                {
                    get;
                }
            }
        }
        /// <summary>
        /// Feedback settings with write-only properties only. Each setter body is empty and there
        /// are no getters, so values cannot be read back, and DoRemoteFeedback takes no parameters,
        /// so nothing links these settings to it.
        /// </summary>
        public class RemoteFeedbackConfig
        {
            /// <summary>
            /// Empty constructor; no property has a backing store, so there is nothing to set up.
            /// </summary>
            public RemoteFeedbackConfig()
            {

            }
            /// <summary>
            /// Unsigned, so a negative literal does not compile without a cast; any uint value,
            /// zero included, is accepted and dropped.
            /// </summary>
            public uint BeepTime
            {
                set
                { 
                }
            }
            public uint BeepFrequency
            {
                set
                {

                }
            }
            public uint LEDTime
            {
                set
                {

                }
            }
            /// <summary>
            /// A null, empty or nonexistent path is accepted without error because the setter never
            /// reads its value.
            /// </summary>
            public string WaveFile
            {
                set
                {

                }
            }
            /// <summary>
            /// Pattern values are accepted without range checks; a cast integer outside the defined
            /// members of the pattern type passes equally.
            /// </summary>
            public BEEPPATTERN BeepPattern
            {
                set
                {

                }
            }
            public LEDPATTERN LEDPattern
            {
                set
                {

                }
            }
        }
    }
    #endregion Version and Remote Scanner

    #region Classes


    /// <summary>
    ///    Represents barcode2 object.  This is the only access
    ///    point to the barcode methods and properties.
    ///</summary>
    public class Barcode2
    {
        /// <summary>
        /// Creates an instance without touching a device: every property stays at its default, so
        /// Config, Version, RemoteScanner and DeviceInfo are null and IsEnabled and IsScanPending
        /// are false.
        /// </summary>
        public Barcode2()
        {
        }
        /// <summary>
        /// The device name is not stored or dereferenced, so a null or unknown name constructs an
        /// instance just as the parameterless form does.
        /// </summary>
        public Barcode2(string deviceName)
        {
        }
        /// <summary>
        /// The Device argument is not stored or read, so passing null does not throw and the
        /// instance is the same as the parameterless one.
        /// </summary>
        public Barcode2(Device device)
        {
        }
        /// <summary>
        /// The device type is ignored; any value, including one cast from an undefined integer,
        /// constructs the same instance.
        /// </summary>
        public Barcode2(DEVICETYPES deviceType)
        {
        }

        #region Properties

        /// <summary>
        /// Get-only and unassigned, so Config is always null. Only the constructors could assign it
        /// and they do not, so callers must null-check before reading settings.
        /// </summary>
        public Config Config
        {
            get;
        }
        /// <summary>
        /// Always null, so reading Version.PDD through this property throws; a separately
        /// constructed Version gives empty strings instead.
        /// </summary>
        public Version Version
        {
            get;
        }
        public RemoteScanner RemoteScanner
        {
            get;
        }
        public DeviceInfo DeviceInfo
        {
            get;
        }
        /// <summary>
        /// Always false, including after Enable, because the get-only property has no assignment
        /// that Enable or the constructors could run.
        /// </summary>
        public bool IsEnabled
        {
            get;
        }
        /// <summary>
        /// Always false: no scan is ever started, so checking this before a new read never waits.
        /// </summary>
        public bool IsScanPending
        {
            get;
        }

        #endregion Properties

        #region Events

        /// <summary>
        /// Handler shape for scan results: a single ScanDataCollection per call.
        /// </summary>
        public delegate void OnScanHandler(ScanDataCollection scanDataCollection);
        /// <summary>
        /// Custom accessors with empty bodies: a handler added with += is not stored, and -= finds
        /// nothing to remove. An event with explicit accessors cannot be raised by name inside the
        /// class, so no OnScanHandler is ever called.
        /// </summary>
        public event OnScanHandler OnScan
        {
            add
            {
            }
            remove
            {
            }
        }

        /// <summary>
        /// Handler shape for status changes: a single StatusData per call.
        /// </summary>
        public delegate void OnStatusHandler(StatusData statusData);
        /// <summary>
        /// Same empty accessors as OnScan, so subscribed status handlers are never kept or called;
        /// adding the same handler twice or removing one never added both pass without error.
        /// </summary>
        public event OnStatusHandler OnStatus
        {
            add
            {
            }
            remove
            {
            }
        }
        #endregion Events

        #region Methods

        #region Reader Operations

        /// <summary>
        /// Returns without changing state: IsEnabled stays false and OnScan never fires afterwards,
        /// so repeated calls are harmless.
        /// </summary>
        public void Enable()
        {
        }
        /// <summary>
        /// No effect; calling it before Enable, after it, or several times is equally accepted.
        /// </summary>
        public void Disable()
        {
        }

        #endregion Reader Operations

        #region Cleanup

        /// <summary>
        /// Releases nothing and leaves the object usable. Barcode2 declares no base interface, so
        /// it must be disposed by this explicit call; a using statement would not accept it.
        /// </summary>
        public void Dispose()
        {
        }
        #endregion Cleanup

        #endregion Methods

    }

    /// <summary>
    ///	Device Information
    ///</summary> 
    public class Device
    {
        #region Properties

        /// <summary>
        /// Get-only and unassigned, so DeviceName is always null, as are FriendlyName and PortName
        /// below; passing such a Device to Barcode2 has the same result as passing none.
        /// </summary>
        public string DeviceName
        {
            get;
        }
        public string FriendlyName
        {
            get;
        }
        public string PortName
        {
            get;
        }
        /// <summary>
        /// Holds the default value of DEVICETYPES, since no constructor assigns it.
        /// </summary>
        public DEVICETYPES DeviceType
        {
            get;
        }

        #endregion Properties

        /// <summary>
        /// Empty constructor; with no setters on any property, every Device created here keeps
        /// default values for its lifetime.
        /// </summary>
        public Device()
        {
        }

    }
    #endregion Classes

}
