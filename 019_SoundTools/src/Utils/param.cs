using System;
using Microsoft.Win32;
using System.Windows.Forms;

namespace SoundTools.Utils
{
	class param
	{
		/*
 - Initialize params data
			-

< SUCCESS ?  >  */
		internal bool init( )
		{
			// Creates the node that Get and Set need; an existing node is kept as it is.
			using( RegistryKey regKey = Registry.CurrentUser.CreateSubKey( string.Format( @"{0}\{1}", @"Software\Selrovel Interactive\", "Sound Tools" ) ) )
			{
				return ( regKey != null );
			}
		}

		/* 
 - Get a key indirectly
			-
			lngth svString[]* regKeyName

^ regKeyName -> registry key name

< value, or "undefined" > */
		internal static string Get( string regKeyName )
		{
			// "undefined" doubles as the not-found marker, so a stored value equal to "undefined"
			// cannot be told apart from a missing one.
			if( Exists( regKeyName ) )
			{
				using( RegistryKey regKey = Registry.CurrentUser.OpenSubKey( string.Format( "{0}\\{1}\\", @"Software\Selrovel Interactive\", "Sound Tools" ) ) )
				{
					if( regKey != null ) return regKey.GetValue( regKeyName ).ToString( );
				}
			}
			return "undefined";
		}




		/* 
 - Get a key indirectly, if node not exists no get and return default &  if key not exists set and return default
		-
		lngth svString[]* regKeyName,
		lngth svString[]* regKeyDefaultValue

^ regKeyName -> registry key name

< value, or regKeyDefaultValue > */
		internal static string Get( string regKeyName, string regKeyDefaultValue )
		{
			// With no node, nothing is written and the default is returned as is.
			if( !NodeExists( ) ) return regKeyDefaultValue;
			// Reads the registry twice, once to test and once to return.
			if( Get( regKeyName ) != "undefined" ) return Get( regKeyName );
			// A missing key is created with the default, so the next call returns the stored
			// value.
			Set( regKeyName, regKeyDefaultValue );
			return regKeyDefaultValue;
		}




		/*
 - Set a key or value indirectly
			-
			lexpath[] regKeyName,
			lngth svString[]* regKeyValue
< SUCCESS ? >  */
		internal static bool Set( string regKeyName, string regKeyValue )
		{
			// Never creates the node; writes only when it already exists.
			if( !NodeExists( ) ) return false;

			// catch error for non matching permissions / impossible operations on registry side
			try
			{
				// Writes under config.regPathFull, while the reads open a fixed path under
				// CurrentUser; both must name the same key.
				Microsoft.Win32.Registry.SetValue( string.Format( "{0}\\{1}\\", config.regPathFull, "Sound Tools" ), regKeyName, regKeyValue, RegistryValueKind.String );
			}
			catch( Exception e )
			{
				MessageBox.Show( String.Format( "Cannot set parameter: {0}{1}{1}Reason:{1}{2}", regKeyName, Environment.NewLine, e.Message ), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1 );
				return false;
			}

			return true;
		}




		/*
 - Check the existence of a key in the target node
			-
			lexpath[] regKeyName

^ regKeyName -> registry key name */
		internal static bool Exists( string regKeyName )
		{
			if( NodeExists( ) )
			{
				using( RegistryKey regKey = Registry.CurrentUser.OpenSubKey( string.Format( @"{0}\{1}", @"Software\Selrovel Interactive\", "Sound Tools" ) ) )
				{
					// A key that exists with a null value counts as missing.
					return ( regKey != null && ( regKey.GetValue( regKeyName ) != null ) );
				}
			}
			else return false;
		}




		/* 
 - Check the existence of the target node */
		internal static bool NodeExists( )
		{
			using( RegistryKey regKey = Registry.CurrentUser.OpenSubKey( string.Format( @"{0}\{1}", @"Software\Selrovel Interactive\", "Sound Tools" ) ) )
			{
				return ( regKey != null );
			}
		}
	}
}

// EOF
