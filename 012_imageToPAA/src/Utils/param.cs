using System;
using Microsoft.Win32;
using System.Windows.Forms;

namespace imageToPAA.Utils
{
	/// <summary>
	/// The options of formMain, kept as text values under this program's own node,
	/// HKEY_CURRENT_USER\Software\selrovel interactive\Dayz Tools\ImageToPAA.
	/// </summary>
	class param
	{
		private static string NodePath => string.Format( "{0}{1}", config.RegPathFull, config.RegNodeName );

		/* 
 - Get a key, or the default when the node or the key does not exist yet
		-
		lngth svString[]* regKeyName,
		lngth svString[]* regKeyDefaultValue

< value, or regKeyDefaultValue > */
		internal static string Get( string regKeyName, string regKeyDefaultValue )
		{
			object value = Registry.GetValue( NodePath, regKeyName, null );
			return value == null ? regKeyDefaultValue : value.ToString( );
		}

		/*
 - Set a key; the node is created by the first write
			-
			lexpath[] regKeyName,
			lngth svString[]* regKeyValue
< SUCCESS ? >  */
		internal static bool Set( string regKeyName, string regKeyValue )
		{
			// catch error for non matching permissions / impossible operations on registry side
			try
			{
				Registry.SetValue( NodePath, regKeyName, regKeyValue, RegistryValueKind.String );
			}
			catch( Exception e )
			{
				MessageBox.Show( String.Format( "Cannot set parameter: {0}{1}{1}Reason:{1}{2}", regKeyName, Environment.NewLine, e.Message ), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1 );
				return false;
			}

			return true;
		}
	}
}
