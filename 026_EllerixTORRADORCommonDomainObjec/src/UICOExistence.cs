/*
 * Holds the coexistence choices for a migration: whether coexistence is on, whether an ADC is
 * present, whether to clear ADC attributes, whether to use legacy contact mode, and the nested
 * ContactCreationOptions. ToSerializedString and FromSerializedString round-trip it as a string.
 */
using System;

namespace Ellerix.TORRADORCommon.DomainObjects
{
		[Serializable]
		 public class UICOExistence
		{

			private bool _coExistence;
			private ContactCreationOptions _contactCreationOptions;
			private bool _HasADC;
			private bool _ClearADCAttributes;
		    private bool _UseLegacyContactModeForCoexistance;
			/// <summary>
			/// ClearADCAttributes is the only flag that starts true. The contact options object is
			/// created here so its getter starts non-null, and IsCoexistence keeps the default
			/// false.
			/// </summary>
			public UICOExistence()
			{
				_contactCreationOptions = new ContactCreationOptions();
				_HasADC = false;
				_ClearADCAttributes = true;
                _UseLegacyContactModeForCoexistance = false;
			}

			public string ToSerializedString()
			{
				byte[] serialized_data = HelperClass.Serialize(this);
				return HelperClass.ByteArrayToString(serialized_data);
			}

			/// <summary>
			/// Returns a new object built from a string made by ToSerializedString and leaves this
			/// one unchanged. The cast throws if the data holds another type.
			/// </summary>
			public UICOExistence FromSerializedString(string serializedData)
			{
				byte[] serialized_data = HelperClass.ConvertToByteArray(serializedData);
				return (UICOExistence) HelperClass.DESerialize(serialized_data);
			}

            public bool UseLegacyContactModeForCoexistance
		    {
                get { return _UseLegacyContactModeForCoexistance; }
                set { _UseLegacyContactModeForCoexistance = value; }
		    }

			public bool ClearADCAttributes
			{
				get{return _ClearADCAttributes;}
				set{_ClearADCAttributes=value;}
			}

		    public bool HasADC
			{
				get{return _HasADC;}
				set{_HasADC=value;}
			}


            public  bool IsCoexistence
            {
                get{return  _coExistence;}
                set{_coExistence=value;}
            }

            /// <summary>
            /// The setter accepts null, which would replace the options object created in the
            /// constructor.
            /// </summary>
            public  ContactCreationOptions ContactCreationOptions
            {
                get{return _contactCreationOptions;}
                set{_contactCreationOptions=value;}
            }




		}

}
