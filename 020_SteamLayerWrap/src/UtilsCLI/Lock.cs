/*
 * Holds a monitor on an object for the span of a using block: the constructor enters it and
 * Dispose exits it.
 */
using System;
using System.Threading;
using Utils;
using System.Xml.Serialization;

namespace UtilsCLI
{
	class Lock : IDisposable
	{
		object m_pObject;
		
		public Lock( object pObject )
		{
			m_pObject = pObject;
			Monitor.Enter( m_pObject );
		}
		
		void Unlock()
		{
			Monitor.Exit( m_pObject );
		}
		
		protected virtual void Dispose( bool disposing )
		{
			if ( disposing )
			{
				Monitor.Exit( m_pObject );
			}
		}
		
		public void Dispose()
		{
			Dispose( true );
			GC.SuppressFinalize( this );
		}
	}
	
}
