using System;
using System.Collections.Generic;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace msclr
{
	namespace interop
	{
		internal class context_node_base
		{
			public context_node_base()
			{
			}

			public static bool _Needs_Context = true;
		}

		internal class marshal_context : IDisposable
		{
			/// <summary>
			/// Holds the objects this context cleans up; CleanUp disposes each entry that
			/// implements IDisposable and skips the rest, and never empties the list, so a second
			/// Dispose disposes the same entries again.
			/// </summary>
			internal readonly LinkedList<object> _clean_up_list = new LinkedList<object>();

			public marshal_context()
			{
			}

			private void CleanUp()
			{
				foreach (object o in _clean_up_list)
				{
					IDisposable disp = o as IDisposable;
					if (disp != null)
					{
						disp.Dispose();
					}
				}
			}

			/// <summary>
			/// Only the disposing path runs CleanUp; a call with false releases nothing.
			/// </summary>
			protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
			{
				if (disposing)
				{
					CleanUp();
				}
			}

			public void Dispose()
			{
				Dispose(true);
				GC.SuppressFinalize(this);
			}

			public class MarshalContextScope
			{
				public MarshalContextScope()
				{
				}
			}
		}

		internal partial class NativeCharBuffer : context_node_base, IDisposable
		{
			private unsafe sbyte* _ptr;

			public void Dispose()
			{
				Dispose(true);
				GC.SuppressFinalize(this);
			}
		}

		internal class UnicodeStringMarshaler : context_node_base, IDisposable
		{
			private IntPtr _ip;

			/// <summary>
			/// Copies the string into unmanaged UTF-16 memory and stores its address in the
			/// caller's slot; that pointer stays valid only until this object is disposed, and a
			/// null string yields a null pointer.
			/// </summary>
			public unsafe UnicodeStringMarshaler(char** _to_object, string _from_object)
			{
				_ip = Marshal.StringToHGlobalUni(_from_object);
				*_to_object = (char*)_ip.ToPointer();
			}

			private void ReleaseManaged()
			{
				ReleaseUnmanaged();
			}

			private void ReleaseUnmanaged()
			{
				// Zeroing the handle after freeing makes repeated releases free the memory just
				// once.
				if (_ip != IntPtr.Zero)
				{
					Marshal.FreeHGlobal(_ip);
					_ip = IntPtr.Zero;
				}
			}

			[HandleProcessCorruptedStateExceptions]
			protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
			{
				// Both branches free the unmanaged buffer.
				if (disposing)
				{
					ReleaseUnmanaged();
				}
				else
				{
					ReleaseUnmanaged();
				}
			}

			public void Dispose()
			{
				Dispose(true);
				GC.SuppressFinalize(this);
			}
		}
	};
};
