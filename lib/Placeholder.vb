' The maker's libraries: one folder per namespace.
