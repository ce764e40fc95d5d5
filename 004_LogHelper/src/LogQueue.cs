using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;

namespace LogHelper
{
    /// <summary>
    /// This class is responsible for maintaining a queue of Log Messages
    /// </summary>
    internal class LogQueue<T>
    {

        #region Constructors

        /// <summary>
        /// Default constructor
        /// </summary>
        public LogQueue()
        {
            m_LogQueue = new Queue<T>();
        }
        #endregion

        #region Private Members
        /// <summary>
        /// Variable that stores the queue
        /// </summary>
        private Queue<T> m_LogQueue;
        #endregion

        #region Private Properties

        /// <summary>
        /// Gets or Sets the log queue
        /// </summary>
        private Queue<T> Queue
        {
            get
            {
                return m_LogQueue;
            }
            set
            {
                m_LogQueue = value;
            }
        }

        #endregion

        #region Public Properties
        /// <summary>
        /// Provides a count on the number of log items available with the queue
        /// </summary>
        public int Count
        {
            get
            {
                return m_LogQueue.Count;
            }
        }
        #endregion

        #region Public Members

        /// <summary>
        /// Adds the object passed to the end of the queue. This method is thread safe
        /// </summary>
        /// <param name="pObjectToEnQ">Object of generic type T</param>
        public void Enqueue(T pObjectToEnQ)
        {
            // This locks the inner Queue object rather than the LogQueue wrapper. The Logger's
            // lock (logQueue) is on the wrapper, so the two locks are separate objects and both
            // are taken.
            Monitor.Enter(m_LogQueue);
            m_LogQueue.Enqueue(pObjectToEnQ);
            Monitor.Exit(m_LogQueue);
        }

        /// <summary>
        /// Removes the first element from the queue and returns the value. This method
        /// is thread safe
        /// </summary>
        /// <returns>Archive data of type generic</returns>
        public T Dequeue()
        {
            T returnValue;
            Monitor.Enter(m_LogQueue);
            // Queue<T>.Dequeue throws InvalidOperationException on an empty queue; the finally
            // still releases the inner lock.
            try
            {
                returnValue = m_LogQueue.Dequeue();
            }
            finally
            {
                Monitor.Exit(m_LogQueue);
            }

            return returnValue;
        }

        /// <summary>
        /// Indicates whether an object exists in the queue. This method is thread safe
        /// </summary>
        /// <param name="pObjectItem">Object of type generic</param>
        /// <returns>True if object item exists; False otherwise</returns>
        public bool Contains(T pObjectItem)
        {
            // Unlike Enqueue and Dequeue, this takes no lock, so callers must lock if other
            // threads may be changing the queue.
            return (m_LogQueue.Contains(pObjectItem));
        }

        /// <summary>
        /// Returns the first item in the queue. This method is not thread safe, to
        /// make it thread safe use lock outside of this method call
        /// </summary>
        /// <returns></returns>
        public object Peek()
        {
            // This throws InvalidOperationException when the queue is empty. It returns object, so
            // callers have to cast to T.
            return m_LogQueue.Peek();
        }
        
        /// <summary>
        /// Clears for log queue
        /// </summary>
        public void Clear()
        {
            // Clear takes no lock either, so callers must synchronize it with Enqueue and Dequeue
            // themselves.
            m_LogQueue.Clear();
        }
        #endregion

    }
}
