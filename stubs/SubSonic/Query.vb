' Stand-in for SubSonic 2, running its queries on PostgreSQL.
