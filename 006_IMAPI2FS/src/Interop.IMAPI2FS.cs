#pragma warning disable 1591

namespace IMAPI2FS
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Event implementation helper class. 
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class DFileSystemImageImportEvents_SinkHelper : DFileSystemImageImportEvents
    {
        
        /// <summary>
        /// Stays null until add assigns it after Advise. While null, events are received but not
        /// passed on.
        /// </summary>
        public DFileSystemImageImportEvents_UpdateImportEventHandler m_UpdateImportDelegate;
        
        /// <summary>
        /// Stays 0 until Advise returns. remove passes this value to Unadvise.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Method UpdateImport attached to event UpdateImport. 
        /// </summary>
        /// <param name="object"> in parameter. </param>
        /// <param name="fileSystem"> in parameter. </param>
        /// <param name="currentItem"> in parameter. </param>
        /// <param name="importedDirectoryItems"> in parameter. </param>
        /// <param name="totalDirectoryItems"> in parameter. </param>
        /// <param name="importedFileItems"> in parameter. </param>
        /// <param name="totalFileItems"> in parameter. </param>
        public void UpdateImport(object @object, FsiFileSystems fileSystem, string currentItem, int importedDirectoryItems, int totalDirectoryItems, int importedFileItems, int totalFileItems)
        {
            // The copy counters arrive as int exactly as the event source sends them. A handler
            // that divides imported items by total items must handle a total of zero.
            if ((this.m_UpdateImportDelegate != null))
            {
                this.m_UpdateImportDelegate(@object, fileSystem, currentItem, importedDirectoryItems, totalDirectoryItems, importedFileItems, totalFileItems);
            }
            return;
        }

        /// <summary>
        /// DFileSystemImageImportEvents_SinkHelper constructor.
        /// </summary>
        internal DFileSystemImageImportEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_UpdateImportDelegate = null;
        }
    }

    /// <summary>
    /// Implementaion of delegate event controler interface. 
    /// </summary>
    internal sealed partial class DFileSystemImageImportEvents_EventProvider : DFileSystemImageImportEvents_Event, IDisposable
    {

        /// <summary>
        /// Connection point container object reference. 
        /// </summary> 
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Event sink helpers. 
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Connection point. 
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Set up all connection point and connection point container object.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmpConnectionPoint = null;
            // This byte array selects which outgoing interface FindConnectionPoint looks for.
            // Changing it attaches sinks to a different event source, or makes the lookup fail.
            System.Guid tmpGUID = new System.Guid(new byte[] { 249, 48, 92, 210, 135, 64, 102, 67, 158, 36, 229, 91, 226, 134, 66, 75 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmpGUID, out tmpConnectionPoint);
            // This field is assigned only after FindConnectionPoint returns. If the lookup throws,
            // it stays null and the next add retries Init.
            this.m_ConnectionPoint = tmpConnectionPoint;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
            return;
        }

        /// <summary>
        /// Occurs to notify clients that an event has happened. 
        /// </summary>
        /// <remarks>
        /// addhandler UpdateImport, Occurs to notify clients that an event has happened. 
        /// </remarks>
        public void add_UpdateImport(DFileSystemImageImportEvents_UpdateImportEventHandler handler)
        {
            // Add and remove lock on this instance, so the sink list and the connection point are
            // never changed by two threads at once.
            System.Threading.Monitor.Enter(this);
            try
            {
                // The connection point is looked up lazily on the first add and again after the
                // last handler was removed, because removal sets it back to null.
                if ((null == this.m_ConnectionPoint))
                {
                    this.Init();
                }
                DFileSystemImageImportEvents_SinkHelper tmpSink = new DFileSystemImageImportEvents_SinkHelper();
                int cookie = 0;
                // Advise runs before the delegate is stored. An event arriving in between hits the
                // null check in the sink and is dropped rather than failing. If Advise throws, the
                // sink is never added to the list.
                this.m_ConnectionPoint.Advise(tmpSink, out cookie);
                tmpSink.m_dwCookie = cookie;
                tmpSink.m_UpdateImportDelegate = handler;
                this.m_aEventSinkHelpers.Add(tmpSink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        /// <summary>
        /// Occurs to notify clients that an event has happened. 
        /// </summary>
        /// <remarks>
        /// removehandler UpdateImport, Occurs to notify clients that an event has happened. 
        /// </remarks>
        public void remove_UpdateImport(DFileSystemImageImportEvents_UpdateImportEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // The list is null before the first add and after the last removal, so a remove at
                // those times does nothing.
                if ((null != this.m_aEventSinkHelpers))
                {
                    int index = 0;
                    int cnt = this.m_aEventSinkHelpers.Count;
                    if ((0 < cnt))
                    {
                        do
                        {
                            DFileSystemImageImportEvents_SinkHelper tmpSink = ((DFileSystemImageImportEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Only the first sink whose delegate equals the handler is removed. If
                            // the same handler was added twice, it needs two removals. A handler
                            // that was never added is ignored.
                            if (((null != tmpSink.m_UpdateImportDelegate) 
                                        && ((tmpSink.m_UpdateImportDelegate.Equals(handler) == true) 
                                        == true)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // The cookie stored at Advise time is what detaches this sink. The
                                // list entry is removed before Unadvise, so if Unadvise throws,
                                // the sink is already gone from the list.
                                this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                                // cnt is the count taken before RemoveAt, so 1 < cnt means other
                                // sinks are still attached. In that case the connection point
                                // stays open. When the last sink goes, the connection point is
                                // released and both fields are set to null, so the next
                                // add_UpdateImport runs Init again.
                                if ((1 < cnt))
                                {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        /// <summary>
        /// Construct DFileSystemImageImportEvents_EventProvider object with connection point container. 
        /// </summary>
        /// <param name="containerObject"> Connection container object which is confirmed to support COM. </param>
        public DFileSystemImageImportEvents_EventProvider(object containerObject)
        {
            // The cast throws InvalidCastException when the object does not implement
            // IConnectionPointContainer, so a bad container fails here and not on the first add.
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(containerObject));
        }

        /// <summary>
        /// Runs the finalization and suppresses the later finalizer call.
        /// </summary>
        public void Dispose()
        {
            // Cleanup runs here, and SuppressFinalize then keeps the garbage collector from
            // running it a second time.
            this.Finalize();
            System.GC.SuppressFinalize(this);
            return;
        }
    }

    /// <summary>
    /// Event implementation helper class. 
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class DFileSystemImageEvents_SinkHelper : DFileSystemImageEvents
    {
        
        /// <summary>
        /// Stays null until add assigns it after Advise. While null, events are received but not
        /// passed on.
        /// </summary>
        public DFileSystemImageEvents_UpdateEventHandler m_UpdateDelegate;
        
        /// <summary>
        /// Stays 0 until Advise returns. remove passes this value to Unadvise.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Method Update attached to event Update. 
        /// </summary>
        /// <param name="object"> in parameter. </param>
        /// <param name="currentFile"> in parameter. </param>
        /// <param name="copiedSectors"> in parameter. </param>
        /// <param name="totalSectors"> in parameter. </param>
        public void Update(object @object, string currentFile, int copiedSectors, int totalSectors)
        {
            // A handler that computes copiedSectors over totalSectors must handle a totalSectors
            // of zero.
            if ((this.m_UpdateDelegate != null))
            {
                this.m_UpdateDelegate(@object, currentFile, copiedSectors, totalSectors);
            }
            return;
        }

        /// <summary>
        /// DFileSystemImageEvents_SinkHelper constructor.
        /// </summary>
        internal DFileSystemImageEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_UpdateDelegate = null;
        }
    }

    /// <summary>
    /// Implementaion of delegate event controler interface. 
    /// </summary>
    internal sealed partial class DFileSystemImageEvents_EventProvider : DFileSystemImageEvents_Event, IDisposable
    {

        /// <summary>
        /// Connection point container object reference. 
        /// </summary> 
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Event sink helpers. 
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Connection point. 
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Set up all connection point and connection point container object.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmpConnectionPoint = null;
            // This byte array selects which outgoing interface FindConnectionPoint looks for.
            // Changing it attaches sinks to a different event source, or makes the lookup fail.
            System.Guid tmpGUID = new System.Guid(new byte[] { 223, 31, 148, 44, 91, 151, 190, 89, 169, 96, 154, 42, 38, 40, 83, 165 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmpGUID, out tmpConnectionPoint);
            // This field is assigned only after FindConnectionPoint returns. If the lookup throws,
            // it stays null and the next add retries Init.
            this.m_ConnectionPoint = tmpConnectionPoint;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
            return;
        }

        /// <summary>
        /// Occurs to notify clients that an event has happened. 
        /// </summary>
        /// <remarks>
        /// addhandler Update, Occurs to notify clients that an event has happened. 
        /// </remarks>
        public void add_Update(DFileSystemImageEvents_UpdateEventHandler handler)
        {
            // Add and remove lock on this instance, so the sink list and the connection point are
            // never changed by two threads at once.
            System.Threading.Monitor.Enter(this);
            try
            {
                // The connection point is looked up lazily on the first add and again after the
                // last handler was removed, because removal sets it back to null.
                if ((null == this.m_ConnectionPoint))
                {
                    this.Init();
                }
                DFileSystemImageEvents_SinkHelper tmpSink = new DFileSystemImageEvents_SinkHelper();
                int cookie = 0;
                // Advise runs before the delegate is stored. An event arriving in between hits the
                // null check in the sink and is dropped rather than failing. If Advise throws, the
                // sink is never added to the list.
                this.m_ConnectionPoint.Advise(tmpSink, out cookie);
                tmpSink.m_dwCookie = cookie;
                tmpSink.m_UpdateDelegate = handler;
                this.m_aEventSinkHelpers.Add(tmpSink);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        /// <summary>
        /// Occurs to notify clients that an event has happened. 
        /// </summary>
        /// <remarks>
        /// removehandler Update, Occurs to notify clients that an event has happened. 
        /// </remarks>
        public void remove_Update(DFileSystemImageEvents_UpdateEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // The list is null before the first add and after the last removal, so a remove at
                // those times does nothing.
                if ((null != this.m_aEventSinkHelpers))
                {
                    int index = 0;
                    int cnt = this.m_aEventSinkHelpers.Count;
                    if ((0 < cnt))
                    {
                        do
                        {
                            DFileSystemImageEvents_SinkHelper tmpSink = ((DFileSystemImageEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Only the first sink whose delegate equals the handler is removed. If
                            // the same handler was added twice, it needs two removals. A handler
                            // that was never added is ignored.
                            if (((null != tmpSink.m_UpdateDelegate) 
                                        && ((tmpSink.m_UpdateDelegate.Equals(handler) == true) 
                                        == true)))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // The cookie stored at Advise time is what detaches this sink. The
                                // list entry is removed before Unadvise, so if Unadvise throws,
                                // the sink is already gone from the list.
                                this.m_ConnectionPoint.Unadvise(tmpSink.m_dwCookie);
                                // cnt is the count taken before RemoveAt, so 1 < cnt means other
                                // sinks are still attached. In that case the connection point
                                // stays open. When the last sink goes, the connection point is
                                // released and both fields are set to null, so the next add_Update
                                // runs Init again.
                                if ((1 < cnt))
                                {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index = (index + 1);
                        }
                        while ((index < cnt));
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            return;
        }

        /// <summary>
        /// Construct DFileSystemImageEvents_EventProvider object with connection point container. 
        /// </summary>
        /// <param name="containerObject"> Connection container object which is confirmed to support COM. </param>
        public DFileSystemImageEvents_EventProvider(object containerObject)
        {
            // The cast throws InvalidCastException when the object does not implement
            // IConnectionPointContainer, so a bad container fails here and not on the first add.
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(containerObject));
        }

        /// <summary>
        /// Runs the finalization and suppresses the later finalizer call.
        /// </summary>
        public void Dispose()
        {
            // Cleanup runs here, and SuppressFinalize then keeps the garbage collector from
            // running it a second time.
            this.Finalize();
            System.GC.SuppressFinalize(this);
            return;
        }
    }

    /// <summary>
    /// Provides ability to define a boot entry for use in an El Torito boot catalog. 
    ///    					           
    /// </summary>
    [ComImport()]
    [Guid("2C941FCE-975B-59BE-A960-9A2A262853A5")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class BootOptionsClass : IBootOptions, BootOptions
    {

        /// <summary>
        /// The body is supplied by the COM runtime, and the call is dispatched by DispId 20 through
        /// the interface on the underlying object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(20)]
        public virtual extern void AssignBootImage([In(), MarshalAs(UnmanagedType.Interface)] FsiStream newVal);
    }

    /// <summary>
    /// Events raised while a file system image is being created. 
    /// </summary>
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FNonExtensible)]
    [Guid("2C941FDF-975B-59BE-A960-9A2A262853A5")]
    public interface DFileSystemImageEvents
    {

        /// <summary>
        /// The object argument marshals as IDispatch and the file name as BStr. Handler delegates
        /// must keep the same parameter order and types.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Update([In(), MarshalAs(UnmanagedType.IDispatch)] object @object, [In(), MarshalAs(UnmanagedType.BStr)] string currentFile, [In()] int copiedSectors, [In()] int totalSectors);
    }

    /// <summary>
    /// The delegate is not exposed to COM. Only managed code subscribes through the event provider.
    /// </summary>
    [ComVisible(false)]
    public delegate void DFileSystemImageEvents_UpdateEventHandler([In(), MarshalAs(UnmanagedType.IDispatch)] object @object, [In(), MarshalAs(UnmanagedType.BStr)] string currentFile, [In()] int copiedSectors, [In()] int totalSectors);

    /// <summary>
    /// Events raised while an existing file system is being imported. 
    /// </summary>
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FNonExtensible)]
    [Guid("D25C30F9-4087-4366-9E24-E55BE286424B")]
    public interface DFileSystemImageImportEvents
    {

        /// <summary>
        /// The parameter order must match the event source's call, because the counts are
        /// positional ints with no other check.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateImport([In(), MarshalAs(UnmanagedType.IDispatch)] object @object, [In()] FsiFileSystems fileSystem, [In(), MarshalAs(UnmanagedType.BStr)] string currentItem, [In()] int importedDirectoryItems, [In()] int totalDirectoryItems, [In()] int importedFileItems, [In()] int totalFileItems);
    }

    /// <summary>
    /// The delegate is not exposed to COM. Only managed code subscribes through the event provider.
    /// </summary>
    [ComVisible(false)]
    public delegate void DFileSystemImageImportEvents_UpdateImportEventHandler([In(), MarshalAs(UnmanagedType.IDispatch)] object @object, [In()] FsiFileSystems fileSystem, [In(), MarshalAs(UnmanagedType.BStr)] string currentItem, [In()] int importedDirectoryItems, [In()] int totalDirectoryItems, [In()] int importedFileItems, [In()] int totalFileItems);

    /// <summary>
    /// Provides properties that hold information on establishing an MSDOS or Windows general boot image. Boot floppy media must be a fixed size. This enum has added support for the 2.88MB standard floppy media size. Boot entries on the CD must be 2048 byte padded in size. An image with a size of 2.88k will be used to create a floppy emulation El Torito boot entry. 
    /// </summary>
    public enum EmulationType
    {
        
        /// <summary>
        /// These values cross the COM boundary as plain integers. Renumbering or reordering them
        /// changes which emulation the native side applies.
        /// </summary>
        EmulationNone = 0,
        
        Emulation12MFloppy = 1,
        
        Emulation144MFloppy = 2,
        
        Emulation288MFloppy = 3,
        
        EmulationHardDisk = 4,
    }

    /// <summary>
    /// Provides the IIMAPIFileItem enumerator interface for a collection of file items. 
    ///    					           
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("2C941FC6-975B-59BE-A960-9A2A262853A5")]
    [ComImport()]
    public class EnumFsiItemsClass : IEnumFsiItems, EnumFsiItems
    {
        
        /// <summary>
        /// Retrieves the indicated number of items in the file system enumeration sequence. If there are fewer than the requested number of elements left in the sequence, it retrieves the remaining elements. The IIMAPIFileItem interface is provided for each item. If an error occurs, no items are returned.
        /// </summary>
        /// <param name="celt">
        /// The number of items to be retrieved.
        ///             </param>
        /// <param name="rgelt">
        /// The IIMAPIFileItem parameters that contain the item information.
        ///             </param>
        /// <param name="pceltFetched">
        /// The number of objects that are enumerated.
        ///             </param>
        /// <returns>
        /// 
        ///         				E_INVALIDARG: Invalid pceltFetched argument provided.
        /// 
        ///         			
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RemoteNext([In()] uint celt, [MarshalAs(UnmanagedType.Interface)] out IFsiItem rgelt, out uint pceltFetched);

        /// <summary>
        /// Skips the next set of items.
        /// </summary>
        /// <param name="celt">
        /// The number of items to skip.
        ///             </param>
        /// <returns>
        /// 
        ///         				E_INVALIDARG: Invalid celt value provided.
        /// 
        ///         			
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Skip([In()] uint celt);

        /// <summary>
        /// Resets to the beginning of the enumerator.
        /// </summary>
        /// <returns>
        /// 
        ///         				E_FAIL: Unable to perform the operation.
        /// 
        ///         			
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Reset();

        /// <summary>
        /// Creates a second enumeration sequence that has the same location in the enumeration sequence as the current one. 
        /// </summary>
        /// <param name="ppEnum">
        /// The duplicate enumerator sequence.
        ///             </param>
        /// <returns>
        /// 
        ///         				E_OUTOFMEMORY: Out of memory condition.
        /// 
        ///         				E_INVALIDARG: Invalid ppEnum value provided.
        /// 
        ///         				E_FAIL: Unable to perform the operation.
        /// 
        ///         			
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clone([MarshalAs(UnmanagedType.Interface)] out EnumFsiItems ppEnum);
    }

    /// <summary>
    /// Provides the IEnumProgressItems enumerator interface for a collection of progress enumeration items. 
    ///    					           
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("2C941FCA-975B-59BE-A960-9A2A262853A5")]
    [ComImport()]
    public class EnumProgressItemsClass : IEnumProgressItems, EnumProgressItems
    {
        
        /// <summary>
        /// Retrieves the indicated number of items in the enumeration sequence from the last data update on the result stream. 
        /// </summary>
        /// <param name="celt">
        /// The number of items to be retrieved.
        ///             </param>
        /// <param name="rgelt">
        /// The IProgressItem parameter that contains the item information.
        ///             </param>
        /// <param name="pceltFetched">
        /// The number of items that are enumerated.
        ///             </param>
        /// <returns>
        /// 
        ///         				E_INVALIDARG: Invalid pceltFetched argument provided. 
        /// 
        ///         			
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RemoteNext([In()] uint celt, [MarshalAs(UnmanagedType.Interface)] out ProgressItem rgelt, out uint pceltFetched);

        /// <summary>
        /// Skips the next set of items. 
        /// </summary>
        /// <param name="celt">
        /// The number of items to skip. 
        ///             </param>
        /// <returns>
        /// 
        ///         				E_INVALIDARG: Invalid pceltFetched value provided.
        /// 
        ///         			
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Skip([In()] uint celt);

        /// <summary>
        /// Resets to the beginning of the enumerator. 
        /// </summary>
        /// <returns>
        /// 
        ///         				E_FAIL: Unable to perform the operation.
        /// 
        ///         			
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Reset();

        /// <summary>
        /// Creates a second enumeration sequence that has the same location in the enumeration sequence as the current one. 
        /// </summary>
        /// <param name="ppEnum">
        /// The duplicate enumerator sequence.
        ///             </param>
        /// <returns>
        /// 
        ///         				E_FAIL: Unable to perform the operation.
        /// 
        ///         				E_OUTOFMEMORY: Out of memory condition.
        /// 
        ///         			
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clone([MarshalAs(UnmanagedType.Interface)] out EnumProgressItems ppEnum);
    }

    /// <summary>
    /// Holds the result of a file system image creation operation. This operation is either the creation of an .ISO file on disk, or the creation of a stream which contains the data for the file system. 
    ///    					           
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("2C941FCC-975B-59BE-A960-9A2A262853A5")]
    public class FileSystemImageResultClass : IFileSystemImageResult2, FileSystemImageResult, IFileSystemImageResult
    {

        /// <summary>
        /// Explicit interface implementations can only be reached through an IFileSystemImageResult
        /// reference, not through a FileSystemImageResultClass variable.
        /// </summary>
        extern FsiStream IFileSystemImageResult.ImageStream
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        extern ProgressItems IFileSystemImageResult.ProgressItems
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// The image size in bytes is TotalBlocks times BlockSize. For example, 3,000,000 blocks of
        /// 2048 bytes is 6,144,000,000 bytes, which is more than int.MaxValue, so multiply as long.
        /// </summary>
        extern int IFileSystemImageResult.TotalBlocks
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Read together with TotalBlocks to get the image size. Both come back as int and their
        /// product can overflow int.
        /// </summary>
        extern int IFileSystemImageResult.BlockSize
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// The BStr is marshalled into a managed string. Releasing the native copy is handled by
        /// the interop marshaller.
        /// </summary>
        extern string IFileSystemImageResult.DiscId
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
    }
}
#pragma warning restore 1591
