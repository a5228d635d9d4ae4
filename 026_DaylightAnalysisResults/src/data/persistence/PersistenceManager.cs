using System;
using System.Collections.Generic;

using NHibernate.Cfg;
using NHibernate;
using System.Collections;
using System.Reflection;
using DaylightAnalysisResults.data;
using System.IO;
using System.Windows.Forms;
using DaylightAnalysis.BaseTypes;
namespace DaylightAnalysisResults.data.persistence
{
    /// <summary>
    /// Cut down version of DaylightAnalysisLibrary.Database - It handles all of the
    /// interactions between data classes and the database
    /// </summary>
    public class PersistenceManager : IDisposable
    {
        /// <summary>
        /// The factory is tied to one database file; switching files means building a new factory
        /// through ConfigureNHibernate.
        /// </summary>
        ISessionFactory m_SessionFactory = null;
        /// <summary>
        /// This is the long-lived session that RetrieveAll and the chunked Save share across calls;
        /// methods that open their own short sessions never touch it.
        /// </summary>
        ISession m_Session = null;
        private string showSQL;
        /// <summary>
        /// Constructor that takes a file path to create a new, or load a new one! - I'll 
        /// handle the sessions accordingly - client is oblivious to session management...
        /// </summary>
        /// <param name="FilePath">The db file to load (or create)</param>
        public PersistenceManager(string FilePath)
        {
            this.ConfigureNHibernate(FilePath);
        }
        /// <summary>
        /// Default constructor - will create a database in the users temp folder
        /// </summary>
        public PersistenceManager()
        {
            // GetTempFileName creates an empty file on disk, and SchemaUpdate then builds the
            // tables inside it.
            string tempDB = Path.GetTempFileName();
            this.ConfigureNHibernate(tempDB);
        }
        /// <summary>
        /// Sets the file path that persistence will use on the next new/open call
        /// </summary>
        /// <param name="FilePath">The file path of the .dad document</param>
        public void SetFilePath(string FilePath)
        {
            // This rebuilds the factory for the new path straight away, and any open session is
            // closed first by clearPersistenceManager.
            this.ConfigureNHibernate(FilePath);
        }
        /// <summary>
        /// clears out the database
        /// </summary>
        public void Dispose()
        {
            // Only the factory is disposed here; the shared session is left as it is.
            m_SessionFactory.Dispose();
        }
        /// <summary>
        /// Copies the database to a new location (or overwrites the one there with the same name!)
        /// </summary>
        /// <param name="filePath">The file path of the destination for the emanating database</param>
        /// <param name="doc">The doc to copy</param>
        public void CopyDatabase(string filePath, DAResultDocument doc)
        {
            //This method simply needs to copy everything in the document to the new location
            //A database object cannot be copied - so we take the current NHibernate session
            //and replicate all of the database model objects to a new location
            //the other issue with this is the fact that the collections are only lazy loaded
            //so we force them into memory and evict the sets from the current session before replicating them

            ISessionFactory tempFactory = m_SessionFactory;
            
                // From this point the manager points at the destination file, and the old factory
                // is held in tempFactory only so it can be closed at the end.
                m_SessionFactory = this.CreateSessionFactory(filePath);                                       
                using (ISession session = m_SessionFactory.OpenSession())
                {   
                    
                    // Everything written to the destination sits in one transaction, so a failure
                    // before Commit leaves nothing half written there.
                    session.Transaction.Begin();
                    //First off we need to replicate the file info object (or else the database created won't be found on opening next time...)
                    session.Replicate(doc.FileInfo, ReplicationMode.Overwrite);

                    //next we need to replicate each of the result set objects
                    foreach (CalculationType c in Enum.GetValues(typeof(CalculationType)))
                    {
                        var resultSet = doc.getResultSet(c);
                        if (resultSet != null)
                        {
                            
                            // Reading Results through reflection lets one loop cover every result
                            // set type, as long as each has a property with that exact name.
                            PropertyInfo propInfo = resultSet.GetType().GetProperty("Results");
                            if(propInfo != null)
                             {
                                   // Enumerating the collection forces the lazy load while the old
                                   // session is still open; once the set is evicted, the entries
                                   // can no longer be fetched.
                                   foreach(var prop in (ICollection)propInfo.GetValue(resultSet, null))
                                  {
                                    //just to get all of the results in memory for when we share the session once more                                   
                                  }
                             } else
                             {
                                   // Without a Results property the lazy entries cannot be loaded,
                                   // so the copy stops here rather than replicating an incomplete
                                   // set.
                                   throw new Exception("Uh oh, couldn't force lazy loaded objects into memory!");
                             }
                            
                            //We evict the set from the current session
                            m_Session.Evict(resultSet);
                            
                            //We then replicate the set to the destination cleanly...
                            session.Replicate(resultSet, ReplicationMode.Overwrite);
                        }
                    }
                    //Then each of the zone data objects
                    if (doc.ZoneData != null)
                    {
                        foreach (ZoneData zoneData in doc.ZoneData.Values)
                        {
                            m_Session.Evict(zoneData);
                            // Overwrite replaces any row with the same Id that already exists in
                            // the destination file.
                            session.Replicate(zoneData, ReplicationMode.Overwrite);

                            
                        }
                    }

                    //Commit the whole thing and we're good
                    session.Transaction.Commit();
                }
                //close our session - which is housed in our persistence manager, not in the result doc ;)
                if (m_Session != null && m_Session.IsOpen)
                {
                    // After the copy the old session belongs to the old file, so it is closed;
                    // later reads open a session on the new factory.
                    m_Session.Close();
                }
                
                // The old factory is closed only after the commit, since the evict calls still
                // needed the session it created.
                tempFactory.Close();
                tempFactory.Dispose();
        }

        /// <summary>
        /// Closes the active session
        /// </summary>
        public void Close()
        {
            if (m_Session != null && m_Session.IsOpen)
            {
                m_Session.Close();
            }
        }

        /// <summary>
        /// Deletes an item from the database
        /// </summary>
        /// <typeparam name="T">The type to delete</typeparam>
        /// <param name="item">The item to delete</param>
        public void Delete<T>(T item)
        {
            // A short session of its own, so deleting does not touch the shared m_Session or its
            // first-level cache.
            using (ISession session = m_SessionFactory.OpenSession())
            using (session.BeginTransaction())
            {
                session.Delete(item);
                session.Transaction.Commit();
            }
        }
        /// <summary>
        /// Deletes all items of a certain type given in a list
        /// </summary>
        /// <typeparam name="T">The object type to delete</typeparam>
        /// <param name="itemsToDelete">The items to delete</param>
        public void Delete<T>(IList<T> itemsToDelete)
        {
            using (ISession session = m_SessionFactory.OpenSession())
            {
                foreach (T current in itemsToDelete)
                {
                    // Each item is committed on its own, so if a later item fails the earlier
                    // deletions stay made.
                    using (session.BeginTransaction())
                    {
                        session.Delete(current);
                        session.Transaction.Commit();
                    }
                }
            }
        }
        /// <summary>
        /// Retrieves all items of a given type from the database
        /// </summary>
        /// <typeparam name="T">The base type of the database objects to retrieve</typeparam>
        /// <param name="sessionAction">The action that the calling method will perform</param>
        /// <returns>a list of DA database objects in the opened session, or matching the type given...</returns>
        public IList<T> RetrieveAll<T>(SessionAction sessionAction = SessionAction.BeginOrContinue)
        {
            // Begin and BeginAndEnd always open a new session and replace any session already
            // held, without closing it.
            if (sessionAction == SessionAction.Begin || sessionAction == SessionAction.BeginAndEnd)
            {
                m_Session = m_SessionFactory.OpenSession();
            }

            // BeginOrContinue reuses the open session and opens one only when there is none;
            // Continue never opens one, so it needs an open session from an earlier call.
            if(m_Session == null || !m_Session.IsOpen)
            {
                if(sessionAction == SessionAction.BeginOrContinue)
                {
                    m_Session = m_SessionFactory.OpenSession();
                }
            }

            //We create a criteria that returns all elements of the match type T (neat neh!)
            IList<T> results = m_Session.CreateCriteria(typeof(T)).List<T>();

            // After End or BeginAndEnd, the returned objects are detached, and any lazy
            // collections on them cannot be loaded any more.
            if (sessionAction == SessionAction.End || sessionAction == SessionAction.BeginAndEnd)
            {
                m_Session.Close();
                m_Session.Dispose();
            }
            return results;
        }

        /// <summary>
        /// Saves or updates the given item to the database - not commit transactions for
        /// consecutive 'chunking' operations are supported - for example, when saving
        /// lots of results, we can set the action to SessionAction.BeginOrContinue, which will
        /// create a new session if one doesn't exist (and is not closed) and commit the 
        /// result - after the last set, the method should be called with the SessionAction.End
        /// to close the session
        /// 
        /// You should only able to call with Begin or BeginAndEnd once per session!!
        /// </summary>
        /// <typeparam name="T">The type of the item to save</typeparam>
        /// <param name="item">The item to save</param>
        /// <param name="sessionAction">The action being performed</param>
        public void Save<T>(T item, SessionAction sessionAction = SessionAction.BeginOrContinue)
        {
            // BeginOrContinue opens a session only when none is open, so the first call in a run
            // creates the session and the later calls reuse it.
            if (sessionAction == SessionAction.Begin || sessionAction == SessionAction.BeginAndEnd ||
                (sessionAction == SessionAction.BeginOrContinue && (m_Session == null || !m_Session.IsOpen)))
            {
                m_Session = m_SessionFactory.OpenSession();
            }

            // Begin uses a plain Save; every other action uses SaveOrUpdate.
            if (sessionAction == SessionAction.Begin)
            {
                using (ITransaction transaction = m_Session.BeginTransaction())
                {
                    m_Session.Save(item);
                    m_Session.Transaction.Commit();
                }
            }
            else
            {
                // Each call commits its own transaction, so items saved in a chunked run are
                // committed one by one and not all together.
                using (ITransaction transaction = m_Session.BeginTransaction())
                {
                    m_Session.SaveOrUpdate(item);
                    m_Session.Transaction.Commit();
                }
            }

            if (sessionAction == SessionAction.End || sessionAction == SessionAction.BeginAndEnd)
            {
                m_Session.Close();
                m_Session.Dispose();
            }
        }


        /// <summary>
        /// Saves a list of objects
        /// </summary>
        /// <typeparam name="T">The type of the items to save</typeparam>
        /// <param name="items">The items to save</param>
        public void Save<T>(List<T> items)
        {
            // One session and one transaction for the whole list, so either every item is
            // committed or none is.
            using (ISession session = m_SessionFactory.OpenSession())
            using (session.BeginTransaction())
            {
                foreach (T item in items)
                {
                    session.SaveOrUpdate(item);
                }
                session.Transaction.Commit();
            }
        }



        /// <summary>
        /// Creates a session factory, using a given filepath - this is how we change the database...
        /// </summary>
        /// <param name="FilePath">The filepath</param>
        private ISessionFactory CreateSessionFactory(string FilePath)
        {
            
            Configuration cfg = new Configuration();

            // A path with a semicolon in it would break this connection string, because the path
            // is dropped in as it is.
            string connectString = string.Format("Data Source={0};Version=3", FilePath);

            IDictionary<String, String> properties = new Dictionary<string, string>();        
            properties.Add("dialect", "NHibernate.Dialect.SQLiteDialect");
            properties.Add("connection.provider", "NHibernate.Connection.DriverConnectionProvider");
            properties.Add("connection.connection_string", connectString);

            // Unless a value has been set, SQL is not echoed to the log.
            if (this.showSQL == null) this.showSQL = "false";
            properties.Add("show_sql", this.showSQL);
            // Maps HQL true and false to 1 and 0, because SQLite has no boolean type.
            properties.Add("query.substitutions", "true=1;false=0");
            properties.Add("driver_class", "NHibernate.Driver.SQLite20Driver");

            cfg.SetProperties(properties);

            Assembly assembly = Assembly.GetExecutingAssembly();
            // The mappings are loaded from this assembly only, so every persisted class needs its
            // mapping in this DLL.
            cfg.AddAssembly(assembly);

            var su = new NHibernate.Tool.hbm2ddl.SchemaUpdate(cfg);

            // The first argument prints the DDL and the second applies it; SchemaUpdate adds
            // missing tables and columns but does not drop any.
            su.Execute(true, true); // script, doupdate                      
            return cfg.BuildSessionFactory();
        }
        /// <summary>
        /// Closes any open database session, and disposes objects
        /// </summary>
        private void clearPersistenceManager()
        {
            // The factory is closed before the session, and both references are cleared so that
            // ConfigureNHibernate starts fresh.
            if (m_SessionFactory != null && !m_SessionFactory.IsClosed)
            {
                m_SessionFactory.Close();
                m_SessionFactory = null;
            }

            if (m_Session != null && m_Session.IsOpen)
            {
                m_Session.Close();
                m_Session = null;
            }

            

        }
        /// <summary>
        /// Configures a new database instance
        /// </summary>
        /// <param name="FilePath"></param>
        private void ConfigureNHibernate(string FilePath)
        {
            try
            {


                // Clearing first means a failure below leaves m_SessionFactory null and not
                // pointing at the old file.
                this.clearPersistenceManager();

                this.m_SessionFactory = this.CreateSessionFactory(FilePath);
            }
            catch (Exception e)
            {
                MessageBox.Show("Could not configure database storage: " + e.Message,
                       "Tas",
                       MessageBoxButtons.OK,
                       MessageBoxIcon.Error);

                // A database that cannot be set up ends the whole process: the WinForms app exits
                // its message loop, and a console host exits with code 1.
                if (Application.MessageLoop)
                {
                    // WinForms app
                    Application.Exit();
                }
                else
                {
                    // Console app
                    System.Environment.Exit(1);
                }
            }
        }

    }
}
