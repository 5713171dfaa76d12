/*
 * Wraps one Entity Framework DbContext of type C to query, add, remove, mark as modified and
 * persist entities of type T. Query methods return deferred IQueryable sequences bound to the
 * current context. Those sequences must be enumerated before Refresh or Dispose disposes that
 * context. Changes from Add, Delete and Edit only reach the database when Save is called. Save
 * reports failure by logging and returning false instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;
using System.Data;

namespace DrateVan.Infrastructure.Repositories
{
    public class GenericRepository<C, T> : IGenericRepository<T>, IDisposable
        where C : DbContext, new()
        where T : class
    {
        /// <summary>
        /// Protected and replaceable through Refresh or the Context setter, so other methods always
        /// use whichever context is current at call time.
        /// </summary>
        protected C _entities;

        public GenericRepository()
        {
            _entities = new C();
        }

        public GenericRepository(C dataContext)
        {
            _entities = dataContext;
        }

        /// <summary>
        /// Disposes the current context and creates a fresh one. Tracked entities and pending
        /// unsaved changes on the old context are dropped, and queries built earlier still point at
        /// the disposed context.
        /// </summary>
        public virtual void Refresh()
        {
            _entities.Dispose();
            _entities = new C();
        }

        public C Context
        {
            get { return _entities; }
            set { _entities = value; }
        }

        public virtual IQueryable<T> GetAll()
        {
            return _entities.Set<T>();
        }

        public virtual IQueryable<T> FindBy(System.Linq.Expressions.Expression<Func<T, bool>> predicate)
        {
            return _entities.Set<T>().Where(predicate);
        }

        /// <summary>
        /// Applies the predicate first, then adds each navigation path as an eager-load Include.
        /// With no paths this gives the same query as the one-argument overload.
        /// </summary>
        public virtual IQueryable<T> FindBy(Expression<Func<T, bool>> predicate, params string[] navigationProperties)
        {
            IQueryable<T> query = FindBy(predicate);
            foreach (string navigationProperty in navigationProperties)
                query = query.Include(navigationProperty);
            return query;
        }

        public virtual void Add(T entity)
        {
            _entities.Set<T>().Add(entity);
        }

        public virtual void Delete(T entity)
        {
            _entities.Set<T>().Remove(entity);
        }

        public virtual void Edit(T entity)
        {
            // Setting the state to Modified attaches an untracked entity and flags all of its
            // properties. Save then writes every column, not only the changed ones.
            _entities.Entry(entity).State = System.Data.Entity.EntityState.Modified;
        }

        /// <summary>
        /// Returns true only when SaveChanges completes. Validation failures and any other
        /// exception are logged and give false, so callers must check the result to know whether
        /// anything was written.
        /// </summary>
        public virtual bool Save()
        {           
            try
            {
                _entities.SaveChanges();
                return true;
            }
            catch (System.Data.Entity.Validation.DbEntityValidationException e)
            {
                LogEFValidationErrorsHelper(e);
            }
            catch (Exception ex)
            {
                ErrorReport.LogError(ex);
            }

            // Runs only after a failed save. The recent query text is read into a local list so it
            // can be inspected while stepping in the debugger.
            if (System.Diagnostics.Debugger.IsAttached)
            {
                // inspect the SQL that is sent to SQL server for additional clues.
                LogEFSqlHelper();
            }

            return false;
        }

        public virtual System.Collections.Generic.IEnumerable<K> RunQuery<K>(string sql, params object[] parameters)
        {            
            // SqlQuery is deferred: the SQL runs when the result is enumerated, so the context
            // must not be disposed or refreshed before then.
            return _entities.Database.SqlQuery<K>(sql, parameters);            
        }

        public int RunRawQuery(string sql, params object[] parameters)
        {
            // this is a non-query and returns the number of rows affected
            return _entities.Database.ExecuteSqlCommand(sql, parameters);
        }

        private void LogEFValidationErrorsHelper(System.Data.Entity.Validation.DbEntityValidationException ex)
        {
            // Logs the exception itself, then a header line and a "PropertyName : ErrorMessage"
            // line for each failing property of each failing entity.
            ErrorReport.LogError(ex);

            ErrorReport.LogMessage("******* EF Related validation errors *********");
            foreach (var eve in ex.EntityValidationErrors)
            {
                foreach (var ve in eve.ValidationErrors)
                {
                    ErrorReport.LogMessage("******* EF Validation Error: *********");
                    ErrorReport.LogMessage(string.Format("{0} : {1}", ve.PropertyName, ve.ErrorMessage));
                }
            }
        }

        private void LogEFSqlHelper()
        {
            // pull the TOP 3 most recently ran commands from the database, 
            // which hopefully should include the command that caused the last exception
            List<string> queries = _entities.Database.SqlQuery<string>("SELECT TOP 3 dest.TEXT AS [Query] " +
                                                       "FROM sys.dm_exec_query_stats AS deqs " +
                                                       "CROSS APPLY sys.dm_exec_sql_text(deqs.sql_handle) AS dest " +
                                                       "ORDER BY deqs.last_execution_time DESC").ToList();
        }

        public void Dispose()
        {
            // The null check covers a context cleared through the Context setter.
            if (_entities != null)
                _entities.Dispose();
        }
    }
}
