/*
 * Connects .NET delegates to COM connection-point events for two sources: one with two vertex
 * events and one with five shape-file events. Each provider wraps a COM object that must expose
 * IConnectionPointContainer. The first handler added makes Init look up the connection point for a
 * fixed interface identifier, and the provider keeps it. Each add advises its own sink helper and
 * records the cookie and handler in a list shared by all of that provider's events. Each remove
 * unadvises the first matching helper, and removing the last one releases the connection point so
 * a later add starts over through Init; adds and removes lock on the provider instance.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;

namespace ArcViewShapeFileOCX_zaltazo
{
    internal sealed partial class __Vertices_EventProvider : __Vertices_Event, IDisposable
    {
        /// <summary>
        /// Holds the sink helpers currently advised, one per added handler, across both vertex
        /// events. It is null before the first add and again after the last remove, and remove
        /// methods treat null as nothing to do.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Set by Init. Null means not yet connected, or released after the last handler went away;
        /// add methods test it to decide whether Init must run.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Set once by the constructor and reused by every Init, so a released connection point can
        /// be looked up again later.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Runs only from add methods, under the lock and only while m_ConnectionPoint is null. It
        /// finds the connection point for the identifier below and creates the helper list, which
        /// is created nowhere else.
        /// </summary>
        private void Init()
        {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
            // Built with the Guid(byte[]) constructor, so the bytes must stay in the order that
            // constructor expects; any change looks up a different interface.
            Guid guid = new Guid(new byte[16]
            {
                37,
                80,
                95,
                127,
                200,
                140,
                93,
                74,
                168,
                35,
                171,
                252,
                74,
                113,
                84,
                171
            });
            // Through the ComTypes interface a failing HRESULT, such as a container without this
            // connection point, is thrown as an exception, and then neither field below is
            // assigned.
            m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Gives this handler its own sink and cookie, so adding the same handler twice makes two
        /// registrations that need two removes.
        /// </summary>
        public void add_VerticeAdded(__Vertices_VerticeAddedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                // The ref overload sets lockTaken only once the lock is held, so the finally block
                // exits the monitor only when entry succeeded.
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    // Connects lazily: nothing is looked up until a handler arrives, and the
                    // lookup runs again after the last handler was removed.
                    Init();
                }
                __Vertices_SinkHelper __Vertices_SinkHelper = new __Vertices_SinkHelper();
                int pdwCookie = 0;
                // Advise registers the sink with the COM source and returns a cookie for this one
                // registration. If it throws, the helper is never added to the list.
                m_ConnectionPoint.Advise(__Vertices_SinkHelper, out pdwCookie);
                // Unadvise needs this cookie to end exactly this registration, so it is kept on
                // the helper.
                __Vertices_SinkHelper.m_dwCookie = pdwCookie;
                __Vertices_SinkHelper.m_VerticeAddedDelegate = handler;
                // List order follows subscription order, and removal takes the earliest matching
                // helper.
                m_aEventSinkHelpers.Add(__Vertices_SinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Ends one registration of handler. If nothing is connected or no helper holds an equal
        /// delegate, it returns with no effect.
        /// </summary>
        public void remove_VerticeAdded(__Vertices_VerticeAddedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    // Count is read before the loop. Because the loop breaks right after its
                    // single RemoveAt, the shrinking list is never indexed past its end.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __Vertices_SinkHelper __Vertices_SinkHelper = (__Vertices_SinkHelper)this.m_aEventSinkHelpers[i];
                        // Delegate equality compares target and method, so a separately created
                        // delegate for the same method and object also matches. Helpers made for
                        // VerticeRead have this field null and are skipped.
                        if (__Vertices_SinkHelper.m_VerticeAddedDelegate != null && __Vertices_SinkHelper.m_VerticeAddedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(__Vertices_SinkHelper.m_dwCookie);
                            // Count is the size before removal and includes helpers of both
                            // events. With one VerticeAdded and one VerticeRead handler, count is
                            // 2 and the connection point stays; removing the remaining one later
                            // sees count 1 and releases it.
                            if (count <= 1)
                            {
                                // ReleaseComObject drops the runtime wrapper's reference. Clearing
                                // both fields then returns the provider to its starting state, so
                                // the next add goes through Init again.
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Only the first match is removed per call.
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like add_VerticeAdded but stores the handler in m_VerticeReadDelegate. Both vertex
        /// events share one connection point and one helper list.
        /// </summary>
        public void add_VerticeRead(__Vertices_VerticeReadEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    Init();
                }
                __Vertices_SinkHelper __Vertices_SinkHelper = new __Vertices_SinkHelper();
                int pdwCookie = 0;
                m_ConnectionPoint.Advise(__Vertices_SinkHelper, out pdwCookie);
                __Vertices_SinkHelper.m_dwCookie = pdwCookie;
                // Only the read field is set, and it is the field remove_VerticeRead compares.
                __Vertices_SinkHelper.m_VerticeReadDelegate = handler;
                m_aEventSinkHelpers.Add(__Vertices_SinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like remove_VerticeAdded but matches on m_VerticeReadDelegate.
        /// </summary>
        public void remove_VerticeRead(__Vertices_VerticeReadEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __Vertices_SinkHelper __Vertices_SinkHelper = (__Vertices_SinkHelper)this.m_aEventSinkHelpers[i];
                        if (__Vertices_SinkHelper.m_VerticeReadDelegate != null && __Vertices_SinkHelper.m_VerticeReadDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(__Vertices_SinkHelper.m_dwCookie);
                            // Helpers added for VerticeAdded count here too, so removing the last
                            // read handler keeps the connection point while any added handler
                            // remains.
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Casting the COM object asks it for IConnectionPointContainer, and an
        /// InvalidCastException is thrown if it does not expose one. No connection is made until a
        /// handler is added.
        /// </summary>
        public __Vertices_EventProvider(object pRCWToConnect)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pRCWToConnect;
        }

        /// <summary>
        /// Release runs first, then SuppressFinalize tells the runtime not to finalize this object.
        /// </summary>
        public void Dispose()
        {
            Release();
            GC.SuppressFinalize(this);
        }
    }

    internal sealed partial class __ShapeFiles_EventProvider : __ShapeFiles_Event, IDisposable
    {
        /// <summary>
        /// Same role as in the vertex provider, but shared by all five shape-file events.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Null until the first add and again after the last remove; add methods call Init when
        /// they find it null.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Assigned only in the constructor and used by every Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Same steps as the vertex Init but with a different interface identifier. It runs only
        /// under the lock from an add method while no connection point is held.
        /// </summary>
        private void Init()
        {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
            // Sixteen bytes for the Guid(byte[]) constructor; they must keep this order to name
            // the same interface.
            Guid guid = new Guid(new byte[16]
            {
                126,
                122,
                25,
                30,
                56,
                179,
                59,
                69,
                163,
                159,
                80,
                206,
                21,
                195,
                176,
                88
            });
            // A failing lookup surfaces as an exception, and then neither field is assigned.
            m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Advises a new sink that carries only the ShapeCreated handler, so each call is a
        /// separate registration with its own cookie.
        /// </summary>
        public void add_ShapeCreated(__ShapeFiles_ShapeCreatedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                // The lock makes the Init check, the Advise and the list insert one step with
                // respect to other adds and removes on this provider.
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    Init();
                }
                __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = new __ShapeFiles_SinkHelper();
                int pdwCookie = 0;
                // If Advise throws, no helper is recorded and the exception leaves after the lock
                // is released.
                m_ConnectionPoint.Advise(__ShapeFiles_SinkHelper, out pdwCookie);
                __ShapeFiles_SinkHelper.m_dwCookie = pdwCookie;
                __ShapeFiles_SinkHelper.m_ShapeCreatedDelegate = handler;
                m_aEventSinkHelpers.Add(__ShapeFiles_SinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the earliest helper whose ShapeCreated delegate equals handler. Helpers for the
        /// other four events have this field null and never match.
        /// </summary>
        public void remove_ShapeCreated(__ShapeFiles_ShapeCreatedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = (__ShapeFiles_SinkHelper)this.m_aEventSinkHelpers[i];
                        if (__ShapeFiles_SinkHelper.m_ShapeCreatedDelegate != null && __ShapeFiles_SinkHelper.m_ShapeCreatedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(__ShapeFiles_SinkHelper.m_dwCookie);
                            // Count covers all five events. With handlers on ShapeCreated,
                            // ShapeOpened and ShapePacked, count is 3, so removing one keeps the
                            // connection point; only the removal that finds count 1 releases it.
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // At most one registration ends per call.
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like add_ShapeCreated, filling m_ShapeDeletedDelegate instead.
        /// </summary>
        public void add_ShapeDeleted(__ShapeFiles_ShapeDeletedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    Init();
                }
                __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = new __ShapeFiles_SinkHelper();
                int pdwCookie = 0;
                m_ConnectionPoint.Advise(__ShapeFiles_SinkHelper, out pdwCookie);
                __ShapeFiles_SinkHelper.m_dwCookie = pdwCookie;
                __ShapeFiles_SinkHelper.m_ShapeDeletedDelegate = handler;
                m_aEventSinkHelpers.Add(__ShapeFiles_SinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like remove_ShapeCreated, matching on m_ShapeDeletedDelegate.
        /// </summary>
        public void remove_ShapeDeleted(__ShapeFiles_ShapeDeletedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                // A null list means no shape handler of any kind is advised.
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = (__ShapeFiles_SinkHelper)this.m_aEventSinkHelpers[i];
                        if (__ShapeFiles_SinkHelper.m_ShapeDeletedDelegate != null && __ShapeFiles_SinkHelper.m_ShapeDeletedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(__ShapeFiles_SinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like add_ShapeCreated, filling m_ShapeModifiedDelegate.
        /// </summary>
        public void add_ShapeModified(__ShapeFiles_ShapeModifiedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    Init();
                }
                __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = new __ShapeFiles_SinkHelper();
                int pdwCookie = 0;
                m_ConnectionPoint.Advise(__ShapeFiles_SinkHelper, out pdwCookie);
                __ShapeFiles_SinkHelper.m_dwCookie = pdwCookie;
                __ShapeFiles_SinkHelper.m_ShapeModifiedDelegate = handler;
                m_aEventSinkHelpers.Add(__ShapeFiles_SinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like remove_ShapeCreated, matching on m_ShapeModifiedDelegate.
        /// </summary>
        public void remove_ShapeModified(__ShapeFiles_ShapeModifiedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = (__ShapeFiles_SinkHelper)this.m_aEventSinkHelpers[i];
                        if (__ShapeFiles_SinkHelper.m_ShapeModifiedDelegate != null && __ShapeFiles_SinkHelper.m_ShapeModifiedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(__ShapeFiles_SinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                // Releasing here ends the provider's hold on the connection point.
                                // A later add finds it null and calls Init again.
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like add_ShapeCreated, filling m_ShapeOpenedDelegate.
        /// </summary>
        public void add_ShapeOpened(__ShapeFiles_ShapeOpenedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    Init();
                }
                __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = new __ShapeFiles_SinkHelper();
                int pdwCookie = 0;
                m_ConnectionPoint.Advise(__ShapeFiles_SinkHelper, out pdwCookie);
                __ShapeFiles_SinkHelper.m_dwCookie = pdwCookie;
                __ShapeFiles_SinkHelper.m_ShapeOpenedDelegate = handler;
                m_aEventSinkHelpers.Add(__ShapeFiles_SinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like remove_ShapeCreated, matching on m_ShapeOpenedDelegate.
        /// </summary>
        public void remove_ShapeOpened(__ShapeFiles_ShapeOpenedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = (__ShapeFiles_SinkHelper)this.m_aEventSinkHelpers[i];
                        if (__ShapeFiles_SinkHelper.m_ShapeOpenedDelegate != null && __ShapeFiles_SinkHelper.m_ShapeOpenedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(__ShapeFiles_SinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like add_ShapeCreated, filling m_ShapePackedDelegate.
        /// </summary>
        public void add_ShapePacked(__ShapeFiles_ShapePackedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_ConnectionPoint == null)
                {
                    Init();
                }
                __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = new __ShapeFiles_SinkHelper();
                int pdwCookie = 0;
                m_ConnectionPoint.Advise(__ShapeFiles_SinkHelper, out pdwCookie);
                __ShapeFiles_SinkHelper.m_dwCookie = pdwCookie;
                __ShapeFiles_SinkHelper.m_ShapePackedDelegate = handler;
                m_aEventSinkHelpers.Add(__ShapeFiles_SinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Works like remove_ShapeCreated, matching on m_ShapePackedDelegate.
        /// </summary>
        public void remove_ShapePacked(__ShapeFiles_ShapePackedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __ShapeFiles_SinkHelper __ShapeFiles_SinkHelper = (__ShapeFiles_SinkHelper)this.m_aEventSinkHelpers[i];
                        if (__ShapeFiles_SinkHelper.m_ShapePackedDelegate != null && __ShapeFiles_SinkHelper.m_ShapePackedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(__ShapeFiles_SinkHelper.m_dwCookie);
                            if (count <= 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// The cast asks the COM object for IConnectionPointContainer and throws
        /// InvalidCastException if it is not exposed. Connection is deferred to the first add.
        /// </summary>
        public __ShapeFiles_EventProvider(object pRCWToConnect)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pRCWToConnect;
        }

        /// <summary>
        /// Calls Release, then SuppressFinalize so the runtime does not finalize this object.
        /// </summary>
        public void Dispose()
        {
            Release();
            GC.SuppressFinalize(this);
        }
    }
}
